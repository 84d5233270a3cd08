// Stands in for the government's eSocial web services WsEnviarLoteEventos and WsConsultarLoteEventos:
// a local HTTPS (client certificate required) SOAP 1.1 server. EnviarLoteEventos checks the batch,
// assigns a protocol and keeps the batch; ConsultarLoteEventos answers "in processing" (101) first,
// then per event a receipt number for a valid signed event or occurrences for an invalid one, and for
// S-1200/S-1210/S-2299/S-2399 the S-5001/S-5003 (or S-5002) totals summed from the event's values (none for a
// termination without severance pay, verbasResc).
// Usage: mono EsocialWs.exe <port> <server.pfx> [pfx password, default "esocial"]   (make-certs.sh makes the pfx)
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Net;
using System.Net.Security;
using System.Net.Sockets;
using System.Security.Authentication;
using System.Security.Cryptography.X509Certificates;
using System.Security.Cryptography.Xml;
using System.Text;
using System.Threading;
using System.Xml;
using System.Xml.Linq;

namespace EsocialWs
{
    public class Servidor
    {
        const string Esquema = "http://www.esocial.gov.br/schema/";
        static readonly XNamespace S = "http://schemas.xmlsoap.org/soap/envelope/",
            SvcEnvio = "http://www.esocial.gov.br/servicos/empregador/lote/eventos/envio/v1_1_0",
            SvcConsulta = "http://www.esocial.gov.br/servicos/empregador/lote/eventos/envio/consulta/retornoProcessamento/v1_1_0",
            Lote = Esquema + "lote/eventos/envio/v1_1_1", RetEnvio = Esquema + "lote/eventos/envio/retornoEnvio/v1_1_0",
            Consulta = Esquema + "lote/eventos/envio/consulta/retornoProcessamento/v1_0_0",
            RetProc = Esquema + "lote/eventos/envio/retornoProcessamento/v1_3_0", RetEvt = Esquema + "evt/retornoEvento/v1_2_1";

        class LoteRecebido { public XElement Envio; public int Consultas; public XElement RetornoEventos; }

        readonly TcpListener _escuta;
        readonly X509Certificate2 _certificado;
        readonly Dictionary<string, LoteRecebido> _lotes = new Dictionary<string, LoteRecebido>();
        long _sequencia = DateTime.UtcNow.Ticks;

        public static void Main(string[] args)
        {
            var servidor = new Servidor(int.Parse(args[0]), new X509Certificate2(args[1], args.Length > 2 ? args[2] : "esocial"));
            Console.WriteLine("eSocial web-service stand-in on https://127.0.0.1:" + servidor.Porta + "/");
            servidor.Executar();
        }

        public Servidor(int porta, X509Certificate2 certificado)
        {
            _certificado = certificado;
            _escuta = new TcpListener(IPAddress.Loopback, porta);
            _escuta.Start();
        }

        public int Porta => ((IPEndPoint)_escuta.LocalEndpoint).Port;

        public void Executar()
        {
            while (true)
                using (var cliente = _escuta.AcceptTcpClient())
                    try { Atender(cliente); }
                    catch (Exception e) { Console.WriteLine("connection dropped: " + e.Message); }
        }

        // One HTTP/1.1 request per connection (answered with Connection: close).
        void Atender(TcpClient cliente)
        {
            using (var ssl = new SslStream(cliente.GetStream(), false, (o, cert, cadeia, erros) => cert != null))
            {
                ssl.AuthenticateAsServer(_certificado, true, SslProtocols.Tls12, false);
                string cab = "";
                int b;
                while (!cab.EndsWith("\r\n\r\n") && (b = ssl.ReadByte()) >= 0) cab += (char)b;
                var linhas = cab.Split(new[] { "\r\n" }, StringSplitOptions.RemoveEmptyEntries);
                var h = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
                foreach (var l in linhas.Skip(1)) h[l.Substring(0, l.IndexOf(':'))] = l.Substring(l.IndexOf(':') + 1).Trim();
                if (h.TryGetValue("Expect", out var expect) && expect.Equals("100-continue", StringComparison.OrdinalIgnoreCase))
                    Escrever(ssl, Encoding.ASCII.GetBytes("HTTP/1.1 100 Continue\r\n\r\n"));
                var corpo = new byte[h.TryGetValue("Content-Length", out var tam) ? int.Parse(tam) : 0];
                for (int lidos = 0, n; lidos < corpo.Length && (n = ssl.Read(corpo, lidos, corpo.Length - lidos)) > 0; lidos += n) { }

                string resposta, status = "200 OK";
                try { resposta = Processar(linhas[0].Split(' ')[1], h.TryGetValue("SOAPAction", out var acao) ? acao.Trim('"') : "", Encoding.UTF8.GetString(corpo)); }
                catch (Exception e)
                {
                    status = "500 Internal Server Error";
                    Console.WriteLine("fault: " + e.Message);
                    resposta = Envelope(new XElement(S + "Fault", new XElement("faultcode", "s:Client"), new XElement("faultstring", e.Message)));
                }
                var bytes = Encoding.UTF8.GetBytes(resposta);
                Escrever(ssl, Encoding.ASCII.GetBytes($"HTTP/1.1 {status}\r\nContent-Type: text/xml; charset=utf-8\r\nContent-Length: {bytes.Length}\r\nConnection: close\r\n\r\n"));
                Escrever(ssl, bytes);
            }
        }

        static void Escrever(SslStream ssl, byte[] bytes) { ssl.Write(bytes); ssl.Flush(); }

        static string Envelope(XElement conteudo) =>
            new XElement(S + "Envelope", new XAttribute(XNamespace.Xmlns + "s", S), new XElement(S + "Body", conteudo)).ToString(SaveOptions.DisableFormatting);

        string Processar(string caminho, string acao, string xml)
        {
            var op = XDocument.Parse(xml, LoadOptions.PreserveWhitespace).Root.Element(S + "Body")?.Elements().FirstOrDefault();
            if (caminho.EndsWith("/enviarloteeventos/WsEnviarLoteEventos.svc", StringComparison.OrdinalIgnoreCase)
                && acao == SvcEnvio.NamespaceName + "/ServicoEnviarLoteEventos/EnviarLoteEventos" && op?.Name == SvcEnvio + "EnviarLoteEventos")
                return Envelope(new XElement(SvcEnvio + "EnviarLoteEventosResponse", new XElement(SvcEnvio + "EnviarLoteEventosResult",
                    Enviar(op.Element(SvcEnvio + "loteEventos")?.Element(Lote + "eSocial")?.Element(Lote + "envioLoteEventos")))));
            if (caminho.EndsWith("/consultarloteeventos/WsConsultarLoteEventos.svc", StringComparison.OrdinalIgnoreCase)
                && acao == SvcConsulta.NamespaceName + "/ServicoConsultarLoteEventos/ConsultarLoteEventos" && op?.Name == SvcConsulta + "ConsultarLoteEventos")
                return Envelope(new XElement(SvcConsulta + "ConsultarLoteEventosResponse", new XElement(SvcConsulta + "ConsultarLoteEventosResult",
                    Consultar(op.Element(SvcConsulta + "consulta")?.Element(Consulta + "eSocial")?.Element(Consulta + "consultaLoteEventos")?.Element(Consulta + "protocoloEnvio")?.Value))));
            throw new InvalidOperationException($"No operation at {caminho} for action '{acao}' and body {op?.Name}.");
        }

        XElement Enviar(XElement envio)
        {
            var eventos = envio?.Element(Lote + "eventos")?.Elements(Lote + "evento").ToList();
            // Only the presence of grupo, ideEmpregador, ideTransmissor and eventos, and the event
            // count, are checked here; the real service also validates the batch against its
            // schema.
            int cd = envio?.Attribute("grupo") == null || envio.Element(Lote + "ideEmpregador") == null || envio.Element(Lote + "ideTransmissor") == null || eventos == null ? 401
                : eventos.Count == 0 ? 405 : eventos.Count > 50 ? 406 : 201;
            var retorno = new XElement(RetEnvio + "retornoEnvioLoteEventos", Status(RetEnvio, cd, cd == 201 ? "Lote Recebido com Sucesso."
                : cd == 401 ? "Lote Incorreto - Erro preenchimento." : cd == 405 ? "Lote Incorreto - Lote nulo ou vazio." : "Lote Incorreto - Quantidade de eventos superior a 50."));
            if (cd == 201)
            {
                string protocolo = $"1.{envio.Attribute("grupo").Value}.{DateTime.Now:yyyyMM}.{Interlocked.Increment(ref _sequencia):D19}";
                _lotes[protocolo] = new LoteRecebido { Envio = envio };
                retorno.Add(new XElement(RetEnvio + "dadosRecepcaoLote", new XElement(RetEnvio + "dhRecepcao", DateTime.Now.ToString("s")),
                    new XElement(RetEnvio + "versaoAplicativoRecepcao", "stand-in"), new XElement(RetEnvio + "protocoloEnvio", protocolo)));
                Console.WriteLine($"EnviarLoteEventos: {eventos.Count} event(s), protocol {protocolo}");
            }
            return new XElement(RetEnvio + "eSocial", retorno);
        }

        static XElement Status(XNamespace ns, int cd, string desc, params object[] mais) =>
            new XElement(ns + "status", new XElement(ns + "cdResposta", cd), new XElement(ns + "descResposta", desc), mais);

        XElement Consultar(string protocolo)
        {
            var retorno = new XElement(RetProc + "retornoProcessamentoLoteEventos");
            // The first query of a protocol always gets 101, and every later query gets the
            // processed result, built once and then reused; the real service answers by its actual
            // processing state. Batches live only in this process's memory.
            if (protocolo == null || !_lotes.TryGetValue(protocolo, out var lote))
                retorno.Add(Status(RetProc, 501, "Solicitação de consulta incorreta - protocolo não encontrado."));
            else if (lote.Consultas++ == 0)
                retorno.Add(Status(RetProc, 101, "Lote aguardando processamento.", new XElement(RetProc + "tempoEstimadoConclusao", 1)));
            else
                retorno.Add(Status(RetProc, 201, "Lote processado com sucesso."), lote.RetornoEventos = lote.RetornoEventos
                    ?? new XElement(RetProc + "retornoEventos", lote.Envio.Element(Lote + "eventos").Elements(Lote + "evento").Select(Processar)));
            Console.WriteLine($"ConsultarLoteEventos {protocolo}: {retorno.Element(RetProc + "status").Element(RetProc + "cdResposta").Value}");
            return new XElement(RetProc + "eSocial", retorno);
        }

        /// <summary>
        /// Only the signature and the Id match are checked here; the real service also validates
        /// each event against its schema and business rules, so an event it would refuse can get a
        /// receipt here.
        /// </summary>
        XElement Processar(XElement evento)
        {
            var id = evento.Attribute("Id")?.Value;
            var evt = evento.Elements().FirstOrDefault();
            var ocorrencias = new List<XElement>();
            if (!AssinaturaValida(evt))
                ocorrencias.Add(Ocorrencia(142, "Assinatura digital do evento inválida ou ausente.", "/eSocial/Signature"));
            if (evt?.Elements().FirstOrDefault()?.Attribute("Id")?.Value != id)
                ocorrencias.Add(Ocorrencia(1010, "O Id do evento difere do Id informado no lote.", "/eSocial/*/@Id"));
            bool ok = ocorrencias.Count == 0;
            var processamento = new XElement(RetEvt + "processamento", new XElement(RetEvt + "cdResposta", ok ? 201 : 401),
                new XElement(RetEvt + "descResposta", ok ? "Sucesso." : "Erro."), new XElement(RetEvt + "dhProcessamento", DateTime.Now.ToString("s")),
                ok ? null : new XElement(RetEvt + "ocorrencias", ocorrencias));
            return new XElement(RetProc + "evento", new XAttribute("Id", id ?? ""), new XElement(RetProc + "retornoEvento",
                new XElement(RetEvt + "eSocial", new XElement(RetEvt + "retornoEvento", new XAttribute("Id", id ?? ""), processamento,
                    ok ? new XElement(RetEvt + "recibo", new XElement(RetEvt + "nrRecibo", $"1.1.{Interlocked.Increment(ref _sequencia):D19}")) : null))),
                ok ? Totais(evt.Elements().First()) : null);
        }

        static XElement Ocorrencia(int codigo, string descricao, string localizacao) =>
            new XElement(RetEvt + "ocorrencia", new XElement(RetEvt + "tipo", 1), new XElement(RetEvt + "codigo", codigo),
                new XElement(RetEvt + "descricao", descricao), new XElement(RetEvt + "localizacao", localizacao));

        // Checks the enveloped signature of the event taken alone, as it was signed.
        static bool AssinaturaValida(XElement evt)
        {
            try
            {
                var doc = new XmlDocument { PreserveWhitespace = true };
                using (var r = evt.CreateReader()) doc.Load(r);
                var assinaturas = doc.DocumentElement.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl);
                var signed = new SignedXml(doc);
                signed.LoadXml((XmlElement)assinaturas[0]);
                return assinaturas.Count == 1 && signed.CheckSignature();
            }
            catch (Exception) { return false; }
        }

        // S-5001 and S-5003 for remuneration/termination, S-5002 for payments: one base per worker, the plain
        // sum of the event's rubric values (vrRubr) or net payments (vrLiq); not the government's calculation.
        static IEnumerable<XElement> Totais(XElement evt)
        {
            string V(string nome) => evt.Descendants().FirstOrDefault(e => e.Name.LocalName == nome)?.Value;
            XElement E(XName nome, params object[] conteudo) => conteudo.All(c => c == null) ? null : new XElement(nome, conteudo);
            decimal Soma(string nome) => evt.Descendants().Where(e => e.Name.LocalName == nome).Sum(e => decimal.Parse(e.Value, CultureInfo.InvariantCulture));
            string perApur = V("perApur") ?? V("perRef") ?? (V("dtDeslig") ?? V("dtTerm"))?.Substring(0, 7);
            XElement Tot(string tipo, string nome, Func<XNamespace, object> conteudo)
            {
                XNamespace n = $"{Esquema}evt/{nome}/v_S_01_03_00";
                return new XElement(RetProc + "tot", new XAttribute("tipo", tipo), new XElement(n + "eSocial",
                    new XElement(n + nome, new XElement(n + "ideEvento", E(n + "perApur", perApur)), conteudo(n))));
            }
            switch (evt.Name.LocalName)
            {
                case "evtPgtos":
                    yield return Tot("S5002", "evtIrrfBenef", n => new XElement(n + "ideTrabalhador", E(n + "cpfBenef", V("cpfBenef")),
                        new XElement(n + "dmDev", E(n + "codCateg", V("codCateg")), new XElement(n + "infoIR", new XElement(n + "tpInfoIR", 11), new XElement(n + "valor", Soma("vrLiq"))))));
                    break;
                case "evtRemun": case "evtDeslig": case "evtTSVTermino":
                    if (evt.Name.LocalName != "evtRemun" && V("verbasResc") == null) break;
                    decimal soma = Soma("vrRubr");
                    yield return Tot("S5001", "evtBasesTrab", n => new XElement(n + "infoCp", new XElement(n + "ideEstabLot", E(n + "codLotacao", V("codLotacao")),
                        new XElement(n + "infoCategIncid", E(n + "matricula", V("matricula")), E(n + "codCateg", V("codCateg")),
                            new XElement(n + "infoBaseCS", new XElement(n + "ind13", 0), new XElement(n + "tpValor", 11), new XElement(n + "valor", soma))))));
                    yield return Tot("S5003", "evtBasesFGTS", n => new XElement(n + "infoFGTS", new XElement(n + "ideEstab", new XElement(n + "ideLotacao", E(n + "codLotacao", V("codLotacao")),
                        new XElement(n + "infoTrabFGTS", E(n + "matricula", V("matricula")), E(n + "codCateg", V("codCateg")),
                            new XElement(n + "infoBaseFGTS", new XElement(n + "basePerApur", new XElement(n + "tpValor", 1), new XElement(n + "remFGTS", soma))))))));
                    break;
            }
        }
    }
}
