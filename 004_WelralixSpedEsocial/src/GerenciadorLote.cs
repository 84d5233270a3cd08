using Welralix.DAL;
using Welralix.DAL.Models;
using Welralix.Sped.Esocial.WsEnviar;
using System;
using System.Collections.Generic;
using System.ServiceModel;
using Welralix.Sped.Esocial.WsConsultar;

namespace Welralix.Sped.Esocial
{
	public class GerenciadorLote
	{
		// The application setting EsocialServicosUrl replaces the base ({0} = "envio"/"consulta", {1} = service path).
		internal static readonly string UrlSvcConfig = System.Configuration.ConfigurationManager.AppSettings["EsocialServicosUrl"];
		private static readonly string UrlSvcBase = UrlSvcConfig ?? "https://webservices.{0}.esocial.gov.br/servicos/empregador/{1}";

		public List<LoteEventos> Lotes { get; internal set; }
		public int EventoCount { get; private set; }
		public string PastaSaida { get; set; }

		private LoteEventos _loteAtual;
		private string _urlServicoEnvio = string.Format(UrlSvcBase, "envio", "enviarloteeventos/WsEnviarLoteEventos.svc");
		private string _urlServicoConsulta = string.Format(UrlSvcBase, "consulta", "consultarloteeventos/WsConsultarLoteEventos.svc");

		public GerenciadorLote(GrupoEnvio grupo, IdeEmpregador empregador, IdePessoa transmissor)
		{
			Lotes = new List<LoteEventos>();
			_loteAtual = new LoteEventos(this, grupo, empregador, transmissor);
			Lotes.Add(_loteAtual);
		}

		/// <summary>
		/// Monta um LoteEventos a partir dos dados gravados no banco
		/// </summary>
		/// <param name="dbIdLote"></param>
		public GerenciadorLote(int dbIdLote)
		{
			// The database context is disposed before the batch is used, so LoteEventos must have
			// already read what it needs.
			using (var dbLote = new EsocialMsgLotesModel())
			{
				_loteAtual = new LoteEventos(this, dbLote.Obter(dbIdLote));
			}
			Lotes = new List<LoteEventos>();
			Lotes.Add(_loteAtual);
		}

		public void AdicionarEvento(object evento, EsocialMsgEvento dbEvento)
		{
			if (_loteAtual.AtingiuLimiteDeEventos())
			{
				// A new batch copies its setup from the first batch, so every batch shares the
				// same group, employer and transmitter.
				_loteAtual = new LoteEventos(Lotes[0]);
				Lotes.Add(_loteAtual);
			}
			// Each event records the current environment at insert time.
			dbEvento.Ambiente = (byte)IdeEvento.Ambiente;
			_loteAtual.AdicionarEvento(evento, dbEvento);
			EventoCount++;
		}

		/// <summary>
		/// Adicionar ao lote os eventos correspondentes a uma mesma solicitação de renúncia
		/// </summary>
		/// <param name="evento"></param>
		/// <param name="dbEventos"></param>
		public void AdicionarEventoMultiplos(object evento, List<EsocialMsgEvento> dbEventos)
		{
			//este trecho duplicado em relação ao método AdicionarEvento deve-se ao fato de os eventos gerados a partir de uma solicitação de renúncia sempre
			//querem estar no mesmo lote (por requisitos de negócio): nunca pode existir o 1º e o respectivo cancelamento em lotes distintos e, obrigatoriamente,
			//a sequência dos eventos é sempre a mesma (1º evento, cancelamento, 2º evento, cancelamento).
			AdicionarEvento(evento, dbEventos[0]);
			// The extra events skip the limit check and go straight into the current batch, so a
			// batch can exceed its event limit to keep the whole sequence together. EventoCount
			// counts only the first event.
			for (int i = 1; i < dbEventos.Count; i++)
			{
				dbEventos[i].Ambiente = dbEventos[0].Ambiente; //todos possuem o mesmo ambiente do 1º
				_loteAtual.DbEventos.Add(dbEventos[i]);
			}
		}

		private TClient InstanciarServico<TClient, TInterface>(string urlServico, Func<System.ServiceModel.Channels.Binding, EndpointAddress, TClient> instanciador) where TClient : ClientBase<TInterface>, new() where TInterface : class
		{
			// Returns null when the transmitter certificate check fails, so callers must handle a
			// null client.
			if (!GerenciadorCertificados.ChecarTransmissor()) return null;

			var endPointAddress = new EndpointAddress(urlServico);
			var bind = new BasicHttpsBinding();
			bind.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;

			bind.MaxReceivedMessageSize = 870400;
			// This sets the process-wide protocol, affecting every HTTPS connection in the
			// application, not just this client.
			System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;

			var serviceClient = instanciador.Invoke(bind, endPointAddress);
			serviceClient.ClientCredentials.ClientCertificate.Certificate = GerenciadorCertificados.Transmissor.Certificate;
			return serviceClient;
		}

		internal ServicoEnviarLoteEventosClient InstanciarServicoEnvio()
		{
			return InstanciarServico<ServicoEnviarLoteEventosClient, ServicoEnviarLoteEventos>(_urlServicoEnvio,
				(b,a) => new ServicoEnviarLoteEventosClient(b, a));
		}

		internal ServicoConsultarLoteEventosClient InstanciarServicoConsulta()
		{
			return InstanciarServico<ServicoConsultarLoteEventosClient, ServicoConsultarLoteEventos>(_urlServicoConsulta,
				(b, a) => new ServicoConsultarLoteEventosClient(b, a));
		}

		public static string ObterNrProtocoloEnvioResumido(string protocoloEnvio)
		{
			if (string.IsNullOrEmpty(protocoloEnvio)) return string.Empty;
			// Takes the two characters at offsets 2–3 as the prefix, so a non-empty protocol
			// shorter than 4 characters throws. The prefix is kept even when the tail below stays
			// empty.
			var prefixoUF = protocoloEnvio.Substring(2, 2);
			var sequencial = string.Empty;
			// Only the last 19 characters are kept, with leading zeros stripped. A protocol of 19
			// characters or fewer yields the prefix alone.
			if (protocoloEnvio.Length > 19)
				sequencial = protocoloEnvio.Substring(protocoloEnvio.Length - 19, 19);
			return prefixoUF + sequencial.TrimStart(new[] {'0'});
		}
	}
}
