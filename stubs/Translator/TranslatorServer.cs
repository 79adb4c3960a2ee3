// Stand-in for the online translation services: an HTTP server on 127.0.0.1 that answers Microsoft Translator's
// v3 protocol (/languages, /translate), Google Translate's v2 REST protocol as Google's client calls it
// (/language/translate/v2/...) and DeepL's (/v2/languages,
// /v2/translate), translating with WordList. A request without a key, or with another key than Key when that is set,
// is refused as the services refuse it.
using System;
using System.Collections.Specialized;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Web;
using Newtonsoft.Json.Linq;

namespace TranslatorStandIn
{
    public sealed class TranslatorServer : IDisposable
    {
        private readonly HttpListener _listener = new HttpListener();

        /// <summary>The server's address, http://127.0.0.1:port (a free port).</summary>
        public string Address { get; }

        public TranslatorServer()
        {
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            Address = "http://127.0.0.1:" + ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            _listener.Prefixes.Add(Address + "/");
            _listener.Start();
            _listener.BeginGetContext(OnRequest, null);
        }

        /// <summary>The only key the server takes, when set; else it takes any.</summary>
        public string Key { get; set; }

        public void Dispose() { _listener.Close(); }

        private void OnRequest(IAsyncResult result)
        {
            HttpListenerContext context;
            try { context = _listener.EndGetContext(result); _listener.BeginGetContext(OnRequest, null); }
            catch (Exception) { return; }   // closed
            var request = context.Request;
            var input = request.Headers["Content-Encoding"] == "gzip" ? new GZipStream(request.InputStream, CompressionMode.Decompress) : request.InputStream;
            string body = new StreamReader(input, Encoding.UTF8).ReadToEnd();
            int status = 200;
            JToken answer;
            try { answer = Answer(request, body, ref status); }
            catch (ArgumentException ex) { status = 400; answer = new JObject { ["message"] = ex.Message }; }
            var bytes = Encoding.UTF8.GetBytes(answer.ToString());
            context.Response.StatusCode = status;
            context.Response.ContentType = "application/json; charset=utf-8";
            context.Response.OutputStream.Write(bytes, 0, bytes.Length);
            context.Response.Close();
        }

        private bool Refused(string key) { return string.IsNullOrEmpty(key) || Key != null && key != Key; }

        private JToken Answer(HttpListenerRequest request, string body, ref int status)
        {
            string path = request.Url.AbsolutePath.TrimEnd('/');
            NameValueCollection query = request.QueryString;
            if (request.ContentType?.StartsWith("application/x-www-form-urlencoded") == true)
                query.Add(HttpUtility.ParseQueryString(body));

            if (path.StartsWith("/language/translate/v2"))   // Google Translate v2
            {
                if (request.Headers["Authorization"]?.StartsWith("Bearer ") != true && Refused(query["key"])) { status = 401; return new JObject(); }
                if (path.EndsWith("/languages"))
                    return new JObject { ["data"] = new JObject { ["languages"] = new JArray(WordList.Languages.Select(l => new JObject { ["language"] = l })) } };
                var json = JObject.Parse(body);   // q, source, target, format
                // Google's v2 answer adds detectedSourceLanguage to each translation when source
                // is left out; this stub never adds it.
                return new JObject
                {
                    ["data"] = new JObject
                    {
                        ["translations"] = new JArray(json["q"].Select(t => new JObject { ["translatedText"] = WordList.Translate((string)t, (string)json["source"], (string)json["target"]) }))
                    }
                };
            }

            if (path == "/languages" || path == "/translate")   // Microsoft Translator v3
            {
                // Microsoft's /languages endpoint needs no subscription key, but this stub answers
                // it with 401 when the key is missing.
                if (Refused(request.Headers["Ocp-Apim-Subscription-Key"])) { status = 401; return new JObject(); }
                if (path == "/languages")
                    return new JObject { ["translation"] = new JObject(WordList.Languages.Select(l => new JProperty(l, new JObject { ["name"] = l, ["nativeName"] = l, ["dir"] = "ltr" }))) };
                return new JArray(JArray.Parse(body).Select(t => new JObject
                {
                    ["translations"] = new JArray(new JObject { ["text"] = WordList.Translate((string)t["Text"], query["from"], query["to"]), ["to"] = query["to"] })
                }));
            }

            if (path.StartsWith("/v2/"))   // DeepL
            {
                if (request.Headers["Authorization"]?.StartsWith("DeepL-Auth-Key ") != true || Refused(request.Headers["Authorization"].Substring(15))) { status = 403; return new JObject(); }
                if (path == "/v2/languages")
                    return new JArray(WordList.Languages.SelectMany(l => query["type"] == "target" && l == "en" ? new[] { "EN-GB", "EN-US" } : new[] { l.ToUpperInvariant() })
                                                        .Select(l => new JObject { ["language"] = l, ["name"] = l, ["supports_formality"] = false }));
                return new JObject
                {
                    ["translations"] = new JArray(query.GetValues("text").Select(t => new JObject
                    {
                        ["detected_source_language"] = query["source_lang"], ["text"] = WordList.Translate(t, query["source_lang"], query["target_lang"])
                    }))
                };
            }

            status = 404;
            return new JObject();
        }
    }
}
