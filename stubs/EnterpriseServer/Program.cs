// Stand-in for the head-office ("corp") server and the store server, one program for both.
// It answers the calls of the Clients library (HTTP POST http://127.0.0.1:<port>/EPOSCorpS/<operation>
// or /EPOSStoreS/<operation>, JSON as Clients.Wire writes it) from its own store, data.json in the
// data folder, which every call's changes are written back to. Users in that file (name: password)
// are the accounts it accepts; with none, it accepts any.
// Usage: mono EnterpriseServer.exe <datadir> <port> [<port> ...]
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Reflection;
using System.Text;
using System.Threading;
using Clients;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

namespace EnterpriseServer
{
    static class Program
    {
        static Data data;
        static string dataFile;

        static void Main(string[] args)
        {
            Directory.CreateDirectory(args[0]);
            dataFile = Path.Combine(args[0], "data.json");
            data = File.Exists(dataFile) ? JsonConvert.DeserializeObject<Data>(File.ReadAllText(dataFile), Wire.Flat) : new Data();
            HttpListener listener = new HttpListener();
            foreach (string port in args.Skip(1).Distinct())
                listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
            listener.Start();
            Console.WriteLine("Enterprise server stand-in listening on " + string.Join(", ", listener.Prefixes));
            while (true)
            {
                HttpListenerContext context = listener.GetContext();
                ThreadPool.QueueUserWorkItem(_ => Answer(context));
            }
        }

        static void Answer(HttpListenerContext context)
        {
            int status = 200;
            object answer;
            try
            {
                string[] path = context.Request.Url.AbsolutePath.Trim('/').Split('/');
                string user = SignedIn(context.Request.Headers["Authorization"]);
                string body = new StreamReader(context.Request.InputStream, Encoding.UTF8).ReadToEnd();
                if (user == null)
                {
                    status = 401;
                    answer = new { Fault = "The user name or password is incorrect." };
                }
                else
                    lock (data)
                    {
                        Services service = path[0] == "EPOSCorpS" ? new CorpService(data, user) : path[0] == "EPOSStoreS" ? new StoreService(data, user) : null;
                        MethodInfo operation = service?.GetType().GetMethod(path[1]);
                        if (operation == null)
                            throw new InvalidOperationException("No operation " + context.Request.Url.AbsolutePath);
                        answer = Invoke(service, operation, body);
                        File.WriteAllText(dataFile, JsonConvert.SerializeObject(data, Wire.Flat));
                    }
            }
            catch (Exception ex)
            {
                status = 500;
                answer = new { Fault = (ex.InnerException ?? ex).Message };
                Console.WriteLine(ex);
            }
            byte[] reply = Encoding.UTF8.GetBytes(JsonConvert.SerializeObject(answer, Wire.Settings));
            context.Response.StatusCode = status;
            context.Response.ContentType = "application/json";
            context.Response.OutputStream.Write(reply, 0, reply.Length);
            context.Response.Close();
        }

        // The user name of a call whose name and password fit an account, else null.
        static string SignedIn(string authorization)
        {
            string[] pair = authorization != null && authorization.StartsWith("Basic ")
                ? Encoding.UTF8.GetString(Convert.FromBase64String(authorization.Substring(6))).Split(new[] { ':' }, 2)
                : new[] { "", "" };
            if (data.Users.Count == 0 || (data.Users.TryGetValue(pair[0], out string password) && password == pair[1]))
                return pair[0];
            return null;
        }

        // Runs the operation with the arguments the body holds, in the order of its parameters that
        // are not out parameters; the out parameters come back in Out, in their order.
        static object Invoke(Services service, MethodInfo operation, string body)
        {
            JsonSerializer serializer = JsonSerializer.Create(Wire.Settings);
            JArray sent = JsonConvert.DeserializeObject<JArray>(body, Wire.Settings);
            ParameterInfo[] parameters = operation.GetParameters();
            object[] values = new object[parameters.Length];
            int next = 0;
            for (int i = 0; i < parameters.Length; i++)
                if (!parameters[i].IsOut)
                    values[i] = sent[next++].ToObject(parameters[i].ParameterType, serializer);
            object result = operation.Invoke(service, values);
            return new { Result = result, Out = parameters.Where(p => p.IsOut).Select(p => values[p.Position]).ToArray() };
        }
    }
}
