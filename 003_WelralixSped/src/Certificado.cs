/*
 * Picks an X.509 certificate from the current user's personal store, either through a selection
 * dialog or by thumbprint, and then reads a person type and a registration number from it. Both
 * selection paths store the chosen certificate and then call the same private extraction step, so
 * Certificate, TipoPessoa and NrInscricao are set together. The dialog path only offers
 * certificates that are valid at the current time and whose issuer contains both C=BR and
 * O=ICP-Brasil.
 */
using System;
using System.Security.Cryptography.X509Certificates;

namespace Welralix.Sped
{
    public class Certificado
    {
        /// <summary>
        /// Null until a selection succeeds; a failed selection returns before assigning, so the
        /// previous certificate and its extracted values stay in place.
        /// </summary>
        private X509Certificate2 _certificate;

        private TipoPessoa _tipoPessoa;
        private string _nrInscricao;

        public enum TipoMsgDialogo
        {
            MsgAssinatura,
            MsgTransmissao
        }

        public X509Certificate2 Certificate { get { return _certificate; } }
        public TipoPessoa TipoPessoa { get { return _tipoPessoa; } }

        public string NrInscricao { get { return _nrInscricao; } }

        /// <summary>
        /// Maps the message kind to the prompt text of the string overload; an enum value outside
        /// the two cases returns false without opening a dialog.
        /// </summary>
        public bool SelecionarPorDialogo(TipoMsgDialogo tipoMsg, IntPtr handlePai = default(IntPtr))
        {
            switch (tipoMsg)
            {
                case TipoMsgDialogo.MsgAssinatura:
                    return SelecionarPorDialogo("Selecione um certificado da seguinte lista para assinar digitalmente os arquivos que serão enviados ao eSocial:", handlePai);
                case TipoMsgDialogo.MsgTransmissao:
                    return SelecionarPorDialogo("Selecione um certificado da seguinte lista para transmitir os arquivos ao eSocial:", handlePai);
                default:
                    return false;
            }
        }

        //Metodo para abrir uma janela que permite selecionar um certificado que esteja no repositório "Pessoal" (Meu).
        public bool SelecionarPorDialogo(string mensagemDialogo = "Selecione um certificado da seguinte lista:", IntPtr handlePai = default(IntPtr))
        {
            X509Certificate2Collection allCerts;
            X509Certificate2Collection validCerts;
            X509Certificate2Collection selectedCert;

            using (X509Store store = new X509Store(StoreName.My, StoreLocation.CurrentUser))
            {
                store.Open(OpenFlags.OpenExistingOnly);
                // A copy: Mono empties the store's own collection when the store is closed.
                allCerts = new X509Certificate2Collection(store.Certificates);
            }

            // Keeps only certificates valid at the current local time, wrapped in a new collection
            // so entries can be removed below.
            validCerts = new X509Certificate2Collection(allCerts.Find(X509FindType.FindByTimeValid, DateTime.Now, false));

            // Walks backwards so that RemoveAt never shifts an index not yet visited; a
            // certificate stays only if its issuer contains both substrings.
            for (var i = validCerts.Count - 1; i >= 0; i--)
            {
                var certIssuer = validCerts[i].Issuer;
                if (!certIssuer.Contains("C=BR") || !certIssuer.Contains("O=ICP-Brasil"))
                    validCerts.RemoveAt(i);
            }

            // An empty collection comes back when the user cancels or picks nothing, and the
            // method then returns false.
            selectedCert = X509Certificate2UI.SelectFromCollection(validCerts, "Selecione um certificado", mensagemDialogo, X509SelectionFlag.SingleSelection, handlePai);

            if (selectedCert.Count == 0)
                return false;

            _certificate = selectedCert[0];

            ExtrairInscricaoDoCertificado();
            return true;
        }

        //Metodo para selecionar certificado por thumbprint
        public bool AcharPorThumbprint(string thumbprint)
        {
            X509Store store = new X509Store(StoreName.My, StoreLocation.CurrentUser);
            store.Open(OpenFlags.OpenExistingOnly);

            // With validOnly set to true, a certificate that fails validation is not matched even
            // if the thumbprint is equal, unlike the dialog path, which filters only by time.
            X509Certificate2Collection certs = store.Certificates.Find(X509FindType.FindByThumbprint, thumbprint, true);
            store.Close();

            if (certs.Count == 0)
                return false;

            _certificate = certs[0];

            ExtrairInscricaoDoCertificado();
            return true;
        }

        //Metodo usado para extrair informações do certificado
        private bool ExtrairInscricaoDoCertificado()
        {
            // Clears the results first; 0 is not a TipoPessoa member and marks that no type was
            // found, which is what remains when no matching entry exists.
            _tipoPessoa = 0;
            _nrInscricao = string.Empty;

            X509ExtensionEnumerator x509ExtEnumerator = _certificate.Extensions.GetEnumerator();
            while (x509ExtEnumerator.MoveNext())
            {
                var xExt = x509ExtEnumerator.Current;

                if (xExt.Oid.Value != "2.5.29.17")
                    continue;

                string asnExtFormat = xExt.Format(false);
                // Mono renders each otherName as "Unknown (160)=<hex DER>": rewrite the ICP-Brasil ones
                // as Windows' "2.16.76.1.3.n=04 len bytes" text read below.
                asnExtFormat = System.Text.RegularExpressions.Regex.Replace(asnExtFormat, "0605604C0103([0-9A-F]{2})A0[0-9A-F]{2}([0-9A-F]+)",
                    m => "2.16.76.1.3." + Convert.ToInt32(m.Groups[1].Value, 16) + "=" + System.Text.RegularExpressions.Regex.Replace(m.Groups[2].Value, "(..)(?!$)", "$1 "));
                string objID;

                // The .3.3 check comes first, so text holding both identifiers is treated as
                // Juridica; if neither appears, the loop stops and the method returns false.
                if (asnExtFormat.Contains("2.16.76.1.3.3"))
                {
                    _tipoPessoa = TipoPessoa.Juridica;
                    objID = "2.16.76.1.3.3";
                }
                else if (asnExtFormat.Contains("2.16.76.1.3.1"))
                {
                    _tipoPessoa = TipoPessoa.Fisica;
                    objID = "2.16.76.1.3.1";
                }
                else
                    break;

                string[] fatores = asnExtFormat.Split(',');

                foreach (string fator in fatores)
                {
                    int pos = fator.IndexOf(objID);
                    if (pos < 0)
                        continue;

                    // Skips the identifier and its '=' and splits the rest on spaces, then drops
                    // the first two tokens, which are the tag and length bytes; for example "04 03
                    // 41 42 43" yields three bytes that decode as "ABC".
                    string[] valor = fator.Substring(pos + objID.Length + 1).Split(' ');
                    byte[] arrByte = new byte[valor.Length - 2];
                    for (int v = 2; v < valor.Length; v++)
                        arrByte[v - 2] = Convert.ToByte(valor[v], 16);

                    string valorResult = System.Text.Encoding.ASCII.GetString(arrByte);

                    switch (_tipoPessoa)
                    {
                        case TipoPessoa.Juridica:
                            _nrInscricao = valorResult;
                            break;

                        case TipoPessoa.Fisica:
                            // For Fisica only the 11 characters starting at index 8 are kept, so
                            // the decoded value must be at least 19 characters long or Substring
                            // throws.
                            _nrInscricao = valorResult.Substring(8, 11);
                            break;

                        default:
                            break;
                    }

                    // Returns at the first fator that contains the identifier; later ones are
                    // ignored.
                    return true;
                }
            }

            return false;
        }
    }
}
