using System;
using System.Reflection;

namespace Welralix.Sped.Esocial
{
    public class IdeEvento
    {
        #region Ambiente de Produção ou Desenvolvimento
        /// <summary>
        /// Fixed at 1; every event built from this property goes out with this environment value.
        /// </summary>
        public static sbyte Ambiente
        {
            get
			{
				return 1; // Versão de produção
            }
        }
        #endregion

        #region Processo de Transmissão (fixo)
        public static sbyte ProcessoEmissao
        {
            get { return 1; }
        }
        #endregion

        #region Versão da Aplicação Emissora
        private static string _versaoAppEmissor;
        public static string VersaoAplicativoEmissor
        {
            get { return _versaoAppEmissor; }
        }
        #endregion

        /// <summary>
        /// Runs once per process; GetEntryAssembly can return null when hosted without a managed
        /// entry point, in which case this library's own assembly is used instead.
        /// </summary>
        static IdeEvento()
        {
            var an = (Assembly.GetEntryAssembly() ?? typeof(IdeEvento).Assembly).GetName();
			_versaoAppEmissor = $"WelralixRH {an.Version}";
		}
    }
}
