/*
 * Converts internal codes and values into the formats the event schemas expect, and generates
 * event IDs. IdEvento keeps per-employer state in a static dictionary so that IDs created within
 * the same second get increasing sequence numbers. The remaining methods are stateless mappings,
 * formatters and string cleaners. Some build on others: Telefone chains FiltrarNumeros and
 * RemoverZerosEsquerda, and ConvSexoEnum builds on ConvSexo.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;
using Welralix.Sped.Esocial.VersaoSimplificada.S2200;
using Welralix.Sped.Esocial.VersaoSimplificada.S1010;

namespace Welralix.Sped.Esocial
{
    public static class Helpers
    {
        /// <summary>
        /// Keyed by the employer's NrInscricaoArquivo, it holds the last timestamp and sequence
        /// issued for that key and is created lazily on first use.
        /// </summary>
        private static Dictionary<string, IdEvt> _idDic;
        private struct IdEvt
        {
            public string tipoInscricao;
            public string nrInscricao;
            public string dataHora;
            public int nrSequencial;
        }

        #region Métodos estáticos
        /// <summary>
        /// Builds "ID" + type + inscription right-padded with zeros to 14 + yyyyMMddHHmmss + a
        /// five-digit sequence (36 characters for a one-digit type). For type 1 and root "12345678"
        /// this gives "ID1" + "12345678000000" + timestamp + "00001". A second call in the same
        /// second gives "00002", and a new second restarts at "00001". Invalid inscriptions return
        /// an empty string.
        /// </summary>
        public static string IdEvento(IdeEmpregador empregador)
        {
            if (!empregador.NumeroInscricaoValido())
                return string.Empty;

            IdEvt idEvt;
            string dataHora = DateTime.Now.ToString("yyyyMMddHHmmss");
            int nrSequencial = 1;

            if (_idDic == null)
                _idDic = new Dictionary<string, IdEvt>();

            if (!_idDic.TryGetValue(empregador.NrInscricaoArquivo, out idEvt))
            {
                idEvt = new IdEvt();
                idEvt.tipoInscricao = Convert.ToString((int)empregador.TipoInscricao);
                idEvt.nrInscricao = empregador.NrInscricaoArquivo.PadRight(14, '0');
            }

            else
            {
                // Se o id já existir...
                if (dataHora == idEvt.dataHora)
                    nrSequencial = idEvt.nrSequencial + 1;
            }

            // The struct is written back to the dictionary because IdEvt is a value type, and
            // changing the copy from TryGetValue leaves the stored entry untouched.
            idEvt.dataHora = dataHora;
            idEvt.nrSequencial = nrSequencial;

            _idDic[empregador.NrInscricaoArquivo] = idEvt;

            return "ID" + idEvt.tipoInscricao + idEvt.nrInscricao + idEvt.dataHora + idEvt.nrSequencial.ToString("00000");
        }

        /// <summary>
        /// Only the length is checked: 14 for Cnpj and 11 for Cpf. Any other type, Cno included, is
        /// rejected, and no check digits are verified.
        /// </summary>
        public static bool NumeroInscricaoValido(TiposInscricao tipoInscricao, string nrInscricao)
        {
            if (string.IsNullOrEmpty(nrInscricao))
                return false;

            int tamanho = 0;

            switch (tipoInscricao)
            {
                case TiposInscricao.Cnpj:
                    tamanho = 14;
                    break;

                case TiposInscricao.Cpf:
                    tamanho = 11;
                    break;

                default:
                    return false;
            }

            if (nrInscricao.Length != tamanho)
                return false;

            return true;
        }

        /// <summary>
        /// Codes 1 and 4 both map to Cnpj; unmapped codes return the enum's underlying value 0.
        /// </summary>
        public static TiposInscricao ConvTipoIdentEmpresa(short tipoIdentWelralix)
        {
            switch (tipoIdentWelralix)
            {
                case 1: // Laudo
                case 4: // Contador
                    return TiposInscricao.Cnpj;

                case 2:
                    return TiposInscricao.Cno;

                case 3:
                    return TiposInscricao.Cpf;

                default:
                    return 0;
            }
        }

        public static string ConvSexo(byte sexoWelralix)
        {
            switch (sexoWelralix)
            {
                case 1: return "M";
                case 2: return "F";
            }
            return string.Empty;
        }

        /// <summary>
        /// Parses by member name, so TS_sexoTrab needs members named M and F; codes other than 1 or
        /// 2 produce an empty string, which Enum.Parse rejects with an exception.
        /// </summary>
        public static TS_sexoTrab ConvSexoEnum(byte sexoWelralix)
        {
            string sexo = ConvSexo(sexoWelralix);
            return (TS_sexoTrab)Enum.Parse(typeof(TS_sexoTrab), sexo);
        }

        /// <summary>
        /// Unmapped codes, including null, fall through to 0.
        /// </summary>
        public static sbyte ConvRacaCor(string racaWelralix)
        {
            switch (racaWelralix)
            {
                case "1": return 5; // Branca
                case "2": return 1; // Preta
                case "4": return 2; // Pardo
                case "6": return 4; // Amarela
                case "8": return 3; // Indígena
                case "9": return 6; // Não informado
            }
            return 0; // Não preenchido
        }

        public static sbyte ConvEstadoCivil(byte estCivilWelralix)
        {
            switch (estCivilWelralix)
            {
                case 1: return 1; // Solteiro
                case 2: return 2; // Casado
                case 3: return 3; // Viúvo
                case 4: return 5; // Viúvo
                case 5: return 1; // Firmou registro de parceria
            }
            return 0; // Não preenchido
        }

        /// <summary>
        /// Codes 1 to 9 are zero-padded, so 3 becomes "03"; 10 and 11 shift to "11" and "12", so
        /// "10" is never produced, and anything else gives an empty string.
        /// </summary>
        public static string ConvGrauInstrucao(byte instrucaoWelralix)
        {
            switch (instrucaoWelralix)
            {
                case 01: // 01
                case 02: // 02
                case 03: // 03
                case 04: // 04
                case 05: // 05
                case 06: // 06
                case 07: // 07
                case 08: // 08
                case 09: // 09
                    return string.Format("{0:00}", instrucaoWelralix);

                case 10: return "11"; // 11
                case 11: return "12"; // 12
            }
            return string.Empty; // Não preenchido
        }

        /// <summary>
        /// Subtracts 1, so code 1 becomes underlying value 0 and code 2 becomes 1; the result
        /// depends on the underlying values of the TS_grauInstr members.
        /// </summary>
        public static TS_grauInstr ConvGrauInstrucaoEnum(byte instrucaoWelralix)
        {
            return (TS_grauInstr)(instrucaoWelralix - 1);
        }

        /// <summary>
        /// Case-sensitive parse by member name; an unknown or empty abbreviation throws.
        /// </summary>
        public static TS_uf ConvUfEnum(string uf)
        {
			return (TS_uf)Enum.Parse(typeof(TS_uf), uf);
		}

        public static string ConvBool(bool valor)
        {
            return valor ? "S" : "N";
        }

        /// <summary>
        /// True maps to underlying value 0 and false to 1, which matches ConvBool's "S"/"N" only if
        /// TS_sim_nao declares its yes member first.
        /// </summary>
        public static TS_sim_nao ConvBoolEnum(bool valor)
        {
			return (TS_sim_nao)(valor ? 0 : 1);
        }

        /// <summary>
        /// decimal.Round uses banker's rounding: 2.345 becomes 2.34 and 2.355 becomes 2.36.
        /// </summary>
        public static decimal ConvDec(decimal valor, int casasDecimais=2)
        {
            return decimal.Round(valor, casasDecimais);
        }

        /// <summary>
        /// A non-string argument makes the cast throw InvalidCastException, while null passes
        /// through to the string overload.
        /// </summary>
        public static string ConvStr(object valor)
        {
            return ConvStr((string)valor);
        }

        public static string ConvStr(string valor)
        {
            if (string.IsNullOrEmpty(valor))
                return null; // manter como null, porque senão vai exportar o nó vazio e dar erro

            // Whitespace-only input trims to an empty string, not null.
            return valor.Trim();
        }

        public static string ConvDtPeriodo(DateTime dt)
        {
            return dt.ToString("yyyy-MM");
        }

        public static string ConvDt(DateTime dt)
        {
            return dt.ToString("yyyy-MM-dd");
        }

        public static string ConvDtAno(DateTime dt)
        {
            return dt.ToString("yyyy");
        }

        public static string ConvHora(DateTime dt)
        {
            return dt.ToString("HHmm");
        }

        /// <summary>
        /// Rounds to two places with banker's rounding: 90 minutes gives 1.5 and 50 minutes gives
        /// 0.83.
        /// </summary>
        public static decimal ConvMinutosParaDecimal(int minutos)
        {
            return Math.Round(decimal.Divide((decimal)minutos, 60), 2);
        }

		public static string FiltrarNumeros(string texto)
		{
			if (string.IsNullOrEmpty(texto))
				return texto;

			// char.IsDigit also accepts non-ASCII decimal digits; null and empty input are
			// returned unchanged.
			return new string(texto.Where(char.IsDigit).ToArray());
		}

        public static string RemoverZerosEsquerda(string texto)
        {
            if (string.IsNullOrEmpty(texto))
                return texto;

            return texto.TrimStart('0');
        }

		public static string RemoverDiacriticos(string texto)
		{
			if (string.IsNullOrEmpty(texto))
				return texto;

			// Decomposition splits an accented letter into its base letter plus a combining mark,
			// so "ç" becomes "c" plus a cedilla; dropping NonSpacingMark characters and
			// recomposing turns "São" into "Sao".
			var normalizedString = texto.Normalize(NormalizationForm.FormD);
			var stringBuilder = new StringBuilder();

			foreach (var c in normalizedString)
			{
				var unicodeCategory = CharUnicodeInfo.GetUnicodeCategory(c);
				if (unicodeCategory != UnicodeCategory.NonSpacingMark)
					stringBuilder.Append(c);
			}

			return stringBuilder.ToString().Normalize(NormalizationForm.FormC);
		}

		/// <summary>
		/// A DDD of "(011)" becomes "11" and "98765-4321" becomes "987654321", giving
		/// "11987654321"; combined results shorter than 10 digits return an empty string.
		/// </summary>
		public static string Telefone(string ddd, string telefone)
		{
			ddd = RemoverZerosEsquerda(FiltrarNumeros(ddd));
			telefone = RemoverZerosEsquerda(FiltrarNumeros(telefone));
			telefone = ddd + telefone;

			if (telefone.Length < 10)
				return string.Empty;

            return telefone;
		}
        #endregion
    }
}
