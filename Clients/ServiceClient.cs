using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

namespace Clients
{
    //----------------------------------------------------------
    // The channel under every client: each operation is one
    // HTTP POST to http://ip:port/<service>/<operation> whose
    // body is the JSON array of the arguments; the answer is
    // {"Result": ..., "Out": [the out parameters]} or, when the
    // server refuses or fails, {"Fault": message}. The user
    // name and password go with each call (HTTP Basic).
    // Like a WCF channel it opens on first use and is faulted
    // by a failed call; a faulted client has to be built anew
    // (ClientUtility.Refresh).
    //----------------------------------------------------------
    public abstract class ServiceClient
    {
        internal enum ChannelState { Created, Opened, Faulted }

        internal readonly string IP;
        internal readonly string Port;
        internal readonly Credentials Credentials;
        readonly string Service;
        internal ChannelState State { get; private set; }

        internal ServiceClient(string ip, string port, Credentials credentials, string service)
        {
            IP = ip;
            Port = port;
            Credentials = credentials;
            Service = service;
        }

        public void Open()
        {
            if (State == ChannelState.Faulted)
                throw new InvalidOperationException("The client cannot be used because it is in the Faulted state.");
            State = ChannelState.Opened;
        }

        protected T Invoke<T>(string operation, params object[] args)
        {
            return Call(operation, args, out JToken[] outs).ToObject<T>(JsonSerializer.Create(Wire.Settings));
        }

        protected T Invoke<T>(string operation, out string message, params object[] args)
        {
            JToken result = Call(operation, args, out JToken[] outs);
            message = (string)outs[0];
            return result.ToObject<T>(JsonSerializer.Create(Wire.Settings));
        }

        protected T Invoke<T>(string operation, out string message, out int totalRows, params object[] args)
        {
            JToken result = Call(operation, args, out JToken[] outs);
            message = (string)outs[0];
            totalRows = (int)outs[1];
            return result.ToObject<T>(JsonSerializer.Create(Wire.Settings));
        }

        JToken Call(string operation, object[] args, out JToken[] outs)
        {
            Open();
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create("http://" + IP + ":" + Port + "/" + Service + "/" + operation);
            request.Method = "POST";
            request.ContentType = "application/json";
            request.Headers[HttpRequestHeader.Authorization] = "Basic " + Convert.ToBase64String(
                Encoding.UTF8.GetBytes(Credentials.UserName + ":" + Credentials.Password));
            string reply;
            try
            {
                byte[] body = Encoding.UTF8.GetBytes(JsonConvert.SerializeObject(args, Wire.Settings));
                using (Stream s = request.GetRequestStream())
                    s.Write(body, 0, body.Length);
                using (WebResponse response = request.GetResponse())
                using (StreamReader sr = new StreamReader(response.GetResponseStream()))
                    reply = sr.ReadToEnd();
            }
            catch (WebException ex)
            {
                State = ChannelState.Faulted;
                if (ex.Response == null)
                    throw;
                using (StreamReader sr = new StreamReader(ex.Response.GetResponseStream()))
                    reply = sr.ReadToEnd();
            }
            JObject answer = JsonConvert.DeserializeObject<JObject>(reply, Wire.Settings);
            if (answer["Fault"] != null)
                throw new Exception((string)answer["Fault"]);
            outs = ((JArray)answer["Out"]).ToArray();
            return answer["Result"];
        }
    }
}
