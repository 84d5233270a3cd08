/*
 * Holds one shared employer certificate, one shared transmitter certificate, and the parent window
 * handle passed to every selection dialog. IniciarPorThumbprints loads both certificates from the
 * store. The Checar methods then open the matching dialog only when no usable certificate is
 * loaded. All state is static, so every caller shares the same two instances.
 */
using System;

namespace Welralix.Sped
{
    public class GerenciadorCertificados
    {
        private static Certificado _certEmpregador;
        private static Certificado _certTransmissor;

        private static IntPtr _handleJanelaPai = default(IntPtr);

        private GerenciadorCertificados()
        {
        }

        /// <summary>
        /// Both boolean results are discarded; a missed thumbprint leaves Certificate null, which
        /// the Checar methods detect later.
        /// </summary>
        public static void IniciarPorThumbprints(string thumbprintEmpregador, string thumbprintTransmissor)
        {
            GerenciadorCertificados.Empregador.AcharPorThumbprint(thumbprintEmpregador);

            GerenciadorCertificados.Transmissor.AcharPorThumbprint(thumbprintTransmissor);
        }

        public static bool ChecarEmpregador()
        {
            if (Empregador.Certificate == null)
                return IniciarEmpregadorPorDialogo();

            return true;
        }

        /// <summary>
        /// Also reopens the dialog when the loaded number does not start with nrInscricao; for
        /// example, a loaded 12345678000199 passes for 12345678, and an empty nrInscricao always
        /// passes.
        /// </summary>
        public static bool ChecarEmpregador(string nrInscricao)
        {
            bool iniciarComDialogo = false;

            if (Empregador.Certificate == null)
                iniciarComDialogo = true;
            else if (!Empregador.NrInscricao.StartsWith(nrInscricao))
                iniciarComDialogo = true;

            if (iniciarComDialogo)
                return IniciarEmpregadorPorDialogo();

            return true;
        }

        //Método que inicia o certificado Empregador por dialogo caso não encontro por thumbprint
        public static bool IniciarEmpregadorPorDialogo()
        {
            return Empregador.SelecionarPorDialogo(Certificado.TipoMsgDialogo.MsgAssinatura, _handleJanelaPai);
        }

        public static bool ChecarTransmissor()
        {
            if (Transmissor.Certificate == null)
                return IniciarTransmissorPorDialogo();

            return true;
        }

        //Método que inicia o certificado transmissor por dialogo caso não encontro por thumbprint
        public static bool IniciarTransmissorPorDialogo()
        {
            return Transmissor.SelecionarPorDialogo(Certificado.TipoMsgDialogo.MsgTransmissao, _handleJanelaPai);
        }

        /// <summary>
        /// Created lazily on first read, so this getter never returns null.
        /// </summary>
        public static Certificado Empregador
        {
            get
            {
                if (_certEmpregador == null)
                    _certEmpregador = new Certificado();

                return _certEmpregador;
            }
        }

        public static Certificado Transmissor
        {
            get
            {
                if (_certTransmissor == null)
                    _certTransmissor = new Certificado();

                return _certTransmissor;
            }
            // Assigning null makes the next read create a fresh Certificado with no certificate
            // loaded.
            set
            {
                _certTransmissor = value;
            }
        }

        public static IntPtr HandleJanelaPai
        {
            get
            {
                return _handleJanelaPai;
            }
            set
            {
                _handleJanelaPai = value;
            }
        }
    }
}
