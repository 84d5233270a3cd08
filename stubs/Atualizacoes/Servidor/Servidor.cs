// Stands in for the download server of the program's updates (Ajuda > Verificar atualizações): a local HTTP server
// that answers a GET for an .exe, whatever its name, with the installer stand-in it holds (Instalador.exe, built
// beside it) and for any other name with that file of its folder. At start it writes UltimaVersaoInstalador.xml
// into its folder with the installer stand-in's file version: <instalador versao="..."/>.
// Usage: mono Atualizacoes.exe <port>   (serves http://localhost:<port>/, any path: only the file name counts)
using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Threading;

namespace Atualizacoes
{
    public sealed class Servidor : IDisposable
    {
        readonly HttpListener _escuta = new HttpListener();
        readonly string _pasta = Path.GetDirectoryName(typeof(Servidor).Assembly.Location);
        readonly string _instalador = typeof(Instalador.Programa).Assembly.Location;

        public static void Main(string[] args)
        {
            using (var servidor = new Servidor(int.Parse(args[0])))
            {
                Console.WriteLine("Update download stand-in on http://localhost:" + args[0] + "/ serving " + servidor._pasta);
                Thread.Sleep(Timeout.Infinite);
            }
        }

        public Servidor(int porta)
        {
            File.WriteAllText(Path.Combine(_pasta, "UltimaVersaoInstalador.xml"),
                "<?xml version=\"1.0\" encoding=\"utf-8\"?>\n<instalador versao=\"" + FileVersionInfo.GetVersionInfo(_instalador).FileVersion + "\" />\n");
            _escuta.Prefixes.Add("http://localhost:" + porta + "/");
            _escuta.Start();
            _escuta.BeginGetContext(Responder, null);
        }

        void Responder(IAsyncResult pedido)
        {
            HttpListenerContext contexto;
            try { contexto = _escuta.EndGetContext(pedido); }
            catch (Exception) { return; }   // stopped
            _escuta.BeginGetContext(Responder, null);
            var nome = Path.GetFileName(contexto.Request.Url.AbsolutePath);
            var arquivo = nome.EndsWith(".exe", StringComparison.OrdinalIgnoreCase) ? _instalador : Path.Combine(_pasta, nome);
            using (var resposta = contexto.Response)
                if (File.Exists(arquivo))
                {
                    var conteudo = File.ReadAllBytes(arquivo);
                    resposta.ContentLength64 = conteudo.Length;
                    resposta.OutputStream.Write(conteudo, 0, conteudo.Length);
                }
                else resposta.StatusCode = 404;
        }

        public void Dispose() => _escuta.Close();
    }
}
