using System;
using System.Linq;

namespace Utilities
{
    // ****************************************************************
    // A very simple mapper class used to copy data between objects.
    // ****************************************************************
    public class Mapper
    {
        public static void MapObjects<S, D>(S Source, D Destination, Action<S, D> OptionalCustomAction = null)
        {
            //--------------------------------------------------------------------------------------
            // Copy properties and fields from one object to another.
            //--------------------------------------------------------------------------------------
            // The generic S is for the source.  D is for the destination.  Source and Destination
            // are the objects with the data we're copying, and where it's going.  The optional Action delegate
            // is for any custom actions you'd like the function to take when performing the mapping.
            //
            // This is very handy for copying data between objects of different types and different layouts.
            // For example, if your DataAccess layer is sending data in a different format than your business  
            // layer object is designed to accept, this will copy the matching properites and fields by name.
            //
            // Example of use:
            //
            //  Utilities.Mapper.MapObjects(DataLayerObj, BusinessObj);
            //
            //  For use in specifying a custom action for the copy; maybe you need some computed
            //  properties in the copy, or there is something in the orginal class that isn't suitable;
            //  you can specify a lambda expression:
            //
            //  Action<DataLayerClassName, BusinessClassName> CustomMapping = (Source, Destination) =>
            //  {
            //      Destination.FullName = Source.FirstName + " " + Source.LastName; 
            //  };
            //  Utilities.Mapper.MapObjects(DataLayerObj, BusinessObj, CustomMapping);
            //
            //--------------------------------------------------------------------------------------
            Type tSource = typeof(S);
            Type tDestination = typeof(D);
            //
            // Reflect the properties and fields of the objects.
            //
            var SProperties = tSource.GetProperties();
            var DProperties = tDestination.GetProperties();
            var SFields = tSource.GetFields();
            var DFields = tDestination.GetFields();
            //
            // Copy the properites and fields that match names.
            //
            SyncObjects(Source, Destination,SProperties, DProperties, SFields, DFields);

            //
            // Call the custom mapping action if supplied.
            //
            if (OptionalCustomAction != null)
                OptionalCustomAction(Source, Destination);
        }

        private static void SyncObjects<S, D>(S Source, D Destination,
                                                System.Reflection.PropertyInfo[] SProperties, System.Reflection.PropertyInfo[] DProperties,
                                                System.Reflection.FieldInfo[] SFields, System.Reflection.FieldInfo[] DFields)
        {
            // Do Fields
            foreach (var fromField in SFields)
            {
                try
                {
                    // First try a field-to-field copy:
                    // Find the corresponding field in the destination, if possible.
                    var toField = DFields.First(x => x.Name == fromField.Name);

                    // Check if the types match.
                    if (fromField.FieldType.Name == toField.FieldType.Name)
                    {
                        var FValue = fromField.GetValue(Source);
                        toField.SetValue(Destination, FValue);
                        continue;
                    }
                }
                catch (Exception) { }
                //
                // If we didn't copy to a field in the destination, try a field to propery copy.
                //
                try
                {
                    // Field to property copy;
                    // Find the corresponding prop in the destination, if possible.
                    var toProperty = DProperties.First(x => x.Name == fromField.Name);

                    // Check if the types match:
                    if (fromField.FieldType.Name == toProperty.PropertyType.Name)
                    {
                        object FValue = fromField.GetValue(Source);
                        toProperty.SetValue(Destination, FValue, null);
                    }
                }
                catch (Exception) { }
            }
            //
            // Do Properties
            //
            foreach (var FromProperty in SProperties)
            {
                try
                {
                    // Property to Property:
                    // Find the corresponding prop in the destination, if possible.
                    var toProperty = DProperties.First(x => x.Name == FromProperty.Name);

                    // Check if the types match:
                    if (FromProperty.PropertyType.Name == toProperty.PropertyType.Name)
                    {
                        var FValue = FromProperty.GetValue(Source);
                        toProperty.SetValue(Destination, FValue, null);
                        continue;
                    }
                }
                catch (Exception) { }
                //
                // If We get here, then try a property to destination field copy:
                //
                try
                {
                    // Property to Field:
                    // Find the corresponding field in the destination, if possible.
                    var toField = DFields.First(x => x.Name == FromProperty.Name);

                    // Check if the types match:
                    if (FromProperty.PropertyType.Name == toField.FieldType.Name)
                    {
                        var FValue = FromProperty.GetValue(Source);
                        toField.SetValue(Destination, FValue);
                    }
                }
                catch (Exception) { }
            }
        }

        //
        // Example of using the mapper object.
        //
        private class ClassA
        {
            public string a;
            public string b {get; set;}
            public string c;
            public string d {get; set;}

            public int Id { get; set; }
            public string FirstName { get; set; }
            public string LastName { get; set; }

        }

        private class ClassB
        {
            public string a="";
            public string b { get; set; }
            public string c { get; set; }
            public string d = "";

            public int Id { get; set; }
            public string FirstName { get; set; }
            public string LastName="";
            public string FullName { get; set; }
            public bool Active { get; set; }

        }
        public static void Examples()
        {
            ClassA A = new ClassA();
            ClassB B = new ClassB();

            A.Id = 1;
            A.FirstName = "John";
            A.LastName = "Smith";
            A.a = "a";
            A.b = "b";
            A.c = "c";
            A.d = "d";
            MapObjects(A, B);

            B = new ClassB();

            Action<ClassA, ClassB> CustomMapping = (Source, Destination) =>
     {
         Destination.FullName = Source.FirstName + " " + Source.LastName;
         Destination.Active = true;
    };
     MapObjects(A, B, CustomMapping);
        }
    }
}
