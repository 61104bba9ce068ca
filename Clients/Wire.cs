using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using Newtonsoft.Json;
using Newtonsoft.Json.Serialization;
using POCO;

namespace Clients
{
    //----------------------------------------------------------
    // How the clients and the server stand-in write their
    // messages: JSON, with each entity written once and
    // referred to by $ref after that, so the navigation
    // cycles (Item.Category.Items ...) survive. The entities'
    // base StateTracker is a data contract, which would make
    // JSON.NET write only its members; every public member is
    // written instead. Decimals are written as they are (5,
    // not 5.0), so they come back with the same digits. Flat
    // leaves the navigations out (the server's own store keeps
    // entities without links).
    //----------------------------------------------------------
    internal static class Wire
    {
        internal static readonly JsonSerializerSettings Settings = Create(false);
        internal static readonly JsonSerializerSettings Flat = Create(true);

        static JsonSerializerSettings Create(bool flat)
        {
            return new JsonSerializerSettings
            {
                PreserveReferencesHandling = PreserveReferencesHandling.Objects,
                FloatParseHandling = FloatParseHandling.Decimal,
                ContractResolver = new EntityResolver(flat),
                Converters = { new ExactDecimal() }
            };
        }

        // A copy of an entity without its links.
        internal static T Copy<T>(T entity)
        {
            return JsonConvert.DeserializeObject<T>(JsonConvert.SerializeObject(entity, Flat), Flat);
        }

        class ExactDecimal : JsonConverter
        {
            public override bool CanConvert(Type type) => type == typeof(decimal) || type == typeof(decimal?);
            public override bool CanRead => false;
            public override object ReadJson(JsonReader reader, Type type, object existing, JsonSerializer serializer) => throw new NotSupportedException();
            public override void WriteJson(JsonWriter writer, object value, JsonSerializer serializer)
            {
                writer.WriteRawValue(((decimal)value).ToString(CultureInfo.InvariantCulture));
            }
        }

        class EntityResolver : DefaultContractResolver
        {
            readonly bool flat;

            internal EntityResolver(bool flat)
            {
                this.flat = flat;
            }

            protected override IList<JsonProperty> CreateProperties(Type type, MemberSerialization memberSerialization)
            {
                IList<JsonProperty> properties = base.CreateProperties(type, MemberSerialization.OptOut);
                if (!flat)
                    return properties;
                return properties.Where(p => !typeof(StateTracker).IsAssignableFrom(p.PropertyType)
                    && !(p.PropertyType.IsGenericType && p.PropertyType.GetGenericTypeDefinition() == typeof(CorpPOCO.FixupCollection<>))).ToList();
            }
        }
    }
}
