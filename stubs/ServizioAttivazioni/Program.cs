// Stand-in for the activation web service, which can't be had here: a small SOAP 1.1 server on
// an HttpListener bound to 127.0.0.1 at the port given on the command line. PubblicaGUIDCliente
// records the customer's GUID, RestituisciDataset returns the rows recorded for a GUID, and
// VerificaLicenza, as a licence server's stand-in, always refuses.
using System;
using System.Data;
using System.Linq;
using System.Net;
using System.Text;
using System.Xml;
using System.Xml.Linq;
using System.Xml.Serialization;

namespace ServizioAttivazioni
{
    /// <summary>
    /// Serves one request at a time. Rispondi names the response element after the called method,
    /// and any exception becomes status 500 with its message written to standard error. The
    /// recorded GUIDs live only in memory, for as long as the process runs.
    /// </summary>
    internal static class Program
    {
        private const string Soap = "http://schemas.xmlsoap.org/soap/envelope/";
        private const string Servizio = "http://tempuri.org/";

        private static readonly DataTable Clienti = new DataTable("Clienti")
        {
            Columns = { { "GUID", typeof(string) }, { "DataPubblicazione", typeof(DateTime) } }
        };

        private static void Main(string[] args)
        {
            var listener = new HttpListener();
            listener.Prefixes.Add("http://127.0.0.1:" + args[0] + "/");
            listener.Start();
            Console.WriteLine("ServizioAttivazioni in ascolto su http://127.0.0.1:" + args[0] + "/");
            while (true)
            {
                HttpListenerContext context = listener.GetContext();
                try
                {
                    Rispondi(context);
                }
                catch (Exception ex)
                {
                    Console.Error.WriteLine(ex.Message);
                    context.Response.StatusCode = 500;
                }
                context.Response.Close();
            }
        }

        private static void Rispondi(HttpListenerContext context)
        {
            XElement chiamata = XDocument.Load(context.Request.InputStream).Root.Element(XName.Get("Body", Soap)).Elements().First();
            string metodo = chiamata.Name.LocalName;
            string guid = (string)chiamata.Element(XName.Get("GUIDCliente", Servizio));
            context.Response.ContentType = "text/xml; charset=utf-8";
            using (XmlWriter writer = XmlWriter.Create(context.Response.OutputStream, new XmlWriterSettings { Encoding = new UTF8Encoding(false) }))
            {
                writer.WriteStartElement("soap", "Envelope", Soap);
                writer.WriteStartElement("soap", "Body", Soap);
                writer.WriteStartElement(metodo + "Response", Servizio);
                writer.WriteStartElement(metodo + "Result", Servizio);
                switch (metodo)
                {
                    case "PubblicaGUIDCliente":
                        Clienti.Rows.Add(guid, DateTime.Now);
                        writer.WriteString("true");
                        break;
                    case "VerificaLicenza":
                        writer.WriteString("false");
                        break;
                    case "RestituisciDataset":
                        var risultato = new DataSet("Attivazioni");
                        risultato.Tables.Add(Clienti.Clone());
                        foreach (DataRow riga in Clienti.Rows.Cast<DataRow>().Where(r => (string)r["GUID"] == guid))
                            risultato.Tables[0].ImportRow(riga);
                        ((IXmlSerializable)risultato).WriteXml(writer);
                        break;
                    default:
                        throw new NotSupportedException(metodo);
                }
                writer.WriteEndDocument();
            }
        }
    }
}
