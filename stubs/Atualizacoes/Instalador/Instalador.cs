// Stands in for the program's installer, which Ajuda > Verificar atualizações downloads and starts: when run it
// adds a line to executado.txt beside itself (its own path, then its arguments) and exits, showing no window.
using System;
using System.IO;
using System.Reflection;

[assembly: AssemblyFileVersion("2.1.0.0")]

namespace Instalador
{
    public static class Programa
    {
        public const string Registro = "executado.txt";

        public static void Main(string[] args)
        {
            var caminho = Assembly.GetExecutingAssembly().Location;
            File.AppendAllText(Path.Combine(Path.GetDirectoryName(caminho), Registro), caminho + " " + string.Join(" ", args) + Environment.NewLine);
        }
    }
}
