/*
 * Builds an eSocial event batch, sends it through a WCF client, then queries the processing result
 * by protocol and saves both stages to the database. A batch is either created empty from group,
 * employer and transmitter identification (or copied from another batch's identification), or
 * loaded from a stored EsocialMsgLote row with its events; a loaded batch has no request tree, so
 * EnviarLoteAoServico returns false for it. The expected order is AdicionarEvento calls, then
 * EnviarLoteAoServico, which sets ProtocoloEnvio and stores the batch as Enviado, then
 * ConsultarLoteDoServico, which uses that protocol. The query stores receipts, totalizer values
 * read from S5001, S5002 and S5003 returns, and occurrences for events without receipt. DbEventos
 * is the state both stages share.
 */
using Welralix.DAL;
using Welralix.DAL.Models;
using Welralix.Sped.Esocial.EnvioLoteEventos;
using Welralix.Sped.Esocial.WsConsultar;
using Welralix.Sped.Esocial.WsEnviar;
using System;
using System.Collections.Generic;
using System.Linq;
using System.ServiceModel;
using System.Xml;
using System.Xml.Linq;

namespace Welralix.Sped.Esocial
{
    /// <summary>
    /// Holds the whole state of one batch across sending and querying; properties with private
    /// setters are outputs of the last send or query call.
    /// </summary>
    public class LoteEventos
    {
        /// <summary>
        /// Supplies the send and query clients; copied into batches created from this one.
        /// </summary>
        GerenciadorLote _gerenciadorLote;
        /// <summary>
        /// Serializable request tree; null for a batch loaded from the database.
        /// </summary>
        eSocial _lote;
        /// <summary>
        /// Number of filled slots in the evento array; for a loaded batch it is the number of
        /// stored events.
        /// </summary>
        int _eventoCount;
        /// <summary>
        /// Database row for the batch; its Id is read after it is saved to link the events to it.
        /// </summary>
        EsocialMsgLote _dbLote;        

        public XElement LoteEnvioXml { get; private set; }
        public XElement RetornoEnvioXml { get; private set; }
        public RetornoEnvioLoteEventos.eSocial RetornoEnvio { get; private set; }
        public string ProtocoloEnvio { get; private set; }
        public string ProtocoloEnvioResumido { get; private set; }
        public int CodRespostaEnvio { get; private set; }
        public string DescRespostaEnvio{ get; private set; }

        /// <summary>
        /// When set, the raw query response is written to this path before it is parsed.
        /// </summary>
        public string CaminhoXmlRetornoProcessamento { get; set; } //parâmetro opcional para a função ConsultarLoteDoServico()
        public XElement RetornoProcessamentoXml { get; private set; }
        public RetornoProcessamentoLote.eSocial RetornoProcessamento { get; private set; }
        public int CodRespostaProcessamento { get; private set; }
        public string DescRespostaProcessamento { get; private set; }
        /// <summary>
        /// Taken from the query status; 0 when the response has no such value.
        /// </summary>
        public int TempoEstimadoConclusaoProcessamentoEmSegundos { get; private set; }

        /// <summary>
        /// Database records of the events in this batch; only events with TipoEvento above zero are
        /// added, so this can be shorter than _eventoCount.
        /// </summary>
        public List<EsocialMsgEvento> DbEventos = new List<EsocialMsgEvento>();
        /// <summary>
        /// Filled by GravarProcessamentoNoBd with events that came back without a receipt number,
        /// paired with their parsed return.
        /// </summary>
        public List<RetornoEventoBundle> RetornoEventosFalhos = new List<RetornoEventoBundle>();

        /// <summary>
        /// Size of the preallocated evento array and the limit checked by AtingiuLimiteDeEventos.
        /// </summary>
        internal const int EventoCountMax = 50;

        /// <summary>
        /// Sets the protocol together with its summarized form, so both stay consistent whenever a
        /// protocol is received or loaded.
        /// </summary>
        private void SetProtocoloEnvio(string value)
        {
            ProtocoloEnvio = value;
            ProtocoloEnvioResumido = GerenciadorLote.ObterNrProtocoloEnvioResumido(value);
        }
        
        /// <summary>
        /// Creates the request tree and a new database row with the same identification; the
        /// environment comes from the static IdeEvento.Ambiente, not from any parameter.
        /// </summary>
        private void CriarLote(int grupo, SByte tpInscEmpregador, string nrInscEmpregador, SByte tpInscTransmissor, string nrInscTransmissor)
        {
            _lote = new eSocial();
            _lote.envioLoteEventos = new eSocialEnvioLoteEventos();
            _lote.envioLoteEventos.grupo = grupo;
            _lote.envioLoteEventos.ideEmpregador = new TIdeEmpregador();
            _lote.envioLoteEventos.ideEmpregador.tpInsc = tpInscEmpregador;
            _lote.envioLoteEventos.ideEmpregador.nrInsc = nrInscEmpregador;
            _lote.envioLoteEventos.ideTransmissor = new TIdeTransmissor();
            _lote.envioLoteEventos.ideTransmissor.tpInsc = tpInscTransmissor;
            _lote.envioLoteEventos.ideTransmissor.nrInsc = nrInscTransmissor;
            _lote.envioLoteEventos.eventos = new eSocialEnvioLoteEventosEventos();
            // The array is allocated at full size; slots past _eventoCount stay null.
            _lote.envioLoteEventos.eventos.evento = new TArquivoEsocial[EventoCountMax]; ;

            _dbLote = new EsocialMsgLote();

            _dbLote.Ambiente = (Byte)IdeEvento.Ambiente;
            _dbLote.EmpregadorTipoInsc = (Byte)tpInscEmpregador;
            _dbLote.EmpregadorNrInsc = nrInscEmpregador;
            _dbLote.TransmissorTipoInsc = (Byte)tpInscTransmissor;
            _dbLote.TransmissorNrInsc = nrInscTransmissor;
        }

        /// <summary>
        /// Shared by the other constructors; it only stores the manager and builds nothing.
        /// </summary>
        private LoteEventos(GerenciadorLote gerenciadorLote)
        {
            _gerenciadorLote = gerenciadorLote;
        }

        /// <summary>
        /// Starts an empty batch; the enum group is stored as its integer value.
        /// </summary>
        internal LoteEventos(GerenciadorLote gerenciadorLote, GrupoEnvio grupo, IdeEmpregador empregador, IdePessoa transmissor) : this(gerenciadorLote)
        {
            CriarLote((int)grupo, empregador.TipoInscricaoArquivo, empregador.NrInscricaoArquivo, transmissor.TipoInscricaoArquivo, transmissor.NrInscricao);
        }

        /// <summary>
        /// Produces a new empty batch with the same group, employer and transmitter as the given
        /// one; its events, count and database row are not copied.
        /// </summary>
        internal LoteEventos(LoteEventos lote) : this(lote._gerenciadorLote)
        {
            CriarLote(lote._lote.envioLoteEventos.grupo, lote._lote.envioLoteEventos.ideEmpregador.tpInsc, lote._lote.envioLoteEventos.ideEmpregador.nrInsc, lote._lote.envioLoteEventos.ideTransmissor.tpInsc, lote._lote.envioLoteEventos.ideTransmissor.nrInsc);
        }

        /// <summary>
        /// Rebuilds a batch from a stored row so its processing can be queried; _lote stays null,
        /// which blocks sending.
        /// </summary>
        internal LoteEventos(GerenciadorLote gerenciadorLote, EsocialMsgLote dbLote) : this(gerenciadorLote)
        {
            _lote = null;

            _dbLote = dbLote;
            SetProtocoloEnvio(dbLote.ProtocoloEnvio);

            using (EsocialMsgEventosModel dbEventosModel = new EsocialMsgEventosModel())
            {
                // Loads the events stored with this batch Id, so processing results can be matched
                // to them by IdEvento.
                DbEventos = dbEventosModel.ObterPorIdLote(dbLote.Id);
            }

            // Keeps the limit check in step with the stored events.
            _eventoCount = DbEventos.Count;
        }

        /// <summary>
        /// An equality test is enough because AdicionarEvento refuses to add once the count reaches
        /// 50, so it never goes beyond.
        /// </summary>
        internal bool AtingiuLimiteDeEventos()
        {
            return _eventoCount == EventoCountMax;
        }

        /// <summary>
        /// Places the event in the next free slot, signed with the employer certificate, with
        /// dbEvento.IdEvento as its Id; returns false without changing anything once 50 slots are
        /// filled.
        /// </summary>
        internal bool AdicionarEvento(object evento, EsocialMsgEvento dbEvento)
        {
            if (AtingiuLimiteDeEventos()) return false;

            _lote.envioLoteEventos.eventos.evento[_eventoCount] = new TArquivoEsocial();

            _lote.envioLoteEventos.eventos.evento[_eventoCount].Id = dbEvento.IdEvento;
            // The event object is serialized and signed here, before the batch itself is
            // serialized in EnviarLoteAoServico.
            XmlDocument doc = Xml.SerializeToXmlDocAndSign(evento, GerenciadorCertificados.Empregador.Certificate);
            _lote.envioLoteEventos.eventos.evento[_eventoCount].Any = doc.DocumentElement;

            // The count grows for every event placed, tracked or not.
            _eventoCount++;

            // An event whose TipoEvento is zero or negative is sent but not tracked, so it is
            // neither saved with the batch nor matched against returns.
            if (dbEvento.TipoEvento > 0) DbEventos.Add(dbEvento);

            return true;
        }

        /// <summary>
        /// Returns false, saving nothing, when no event is tracked or no protocol was received;
        /// otherwise stores the batch as sent, then links and saves its events.
        /// </summary>
        private bool GravarEnvioNoBd()
        {
            if (DbEventos.Count == 0) return false;
            if (String.IsNullOrEmpty(ProtocoloEnvio)) return false;

            _dbLote.ProtocoloEnvio = ProtocoloEnvio;
            // Reception time is null when the return lacks any part of that path.
            _dbLote.DataHoraRecepcao = RetornoEnvio?.retornoEnvioLoteEventos?.dadosRecepcaoLote?.dhRecepcao;
            _dbLote.Status = (byte)EsocialMsgLoteStatus.Enviado;

            // The batch row is saved first so that its Id is available for the events below.
            using (EsocialMsgLotesModel dbLoteModel = new EsocialMsgLotesModel())
            {
                dbLoteModel.Gravar(_dbLote);
            }

            foreach (EsocialMsgEvento evento in DbEventos)
            {
                evento.IdEsocialMsgLote = _dbLote.Id;
            }

            using (EsocialMsgEventosModel dbEventosModel = new EsocialMsgEventosModel()) //atualiza o registro dos eventos EsocialMsgEventos.IdEsocialMsgLote
            {
                dbEventosModel.Gravar(DbEventos);
            }

            return true;
        }

        /// <summary>
        /// Writes nothing when no event is tracked or the response carries no event list; otherwise
        /// marks the batch processed and saves per-event results, totalizers and occurrences.
        /// </summary>
        private void GravarProcessamentoNoBd()
        {
            if (DbEventos.Count == 0) return;
            // Any missing level in the response yields null here.
            var eventos = RetornoProcessamento?.retornoProcessamentoLoteEventos?.retornoEventos?.evento;
            if (eventos == null) return;

            // The batch is marked processed even when some of its events were rejected.
            _dbLote.Status = (byte)EsocialMsgLoteStatus.Processado;

            using (EsocialMsgLotesModel dbLoteModel = new EsocialMsgLotesModel())
            {
                dbLoteModel.Gravar(_dbLote);
            }

            // Collects totalizer rows from all events so they can be saved per event after the
            // events themselves.
            var tots = new List<EsocialMsgEventoRetorno>();

            foreach (var evento in eventos)
            {
                // Each returned event carries its own eSocial document, parsed here to read Id,
                // processing time, receipt and occurrences.
                var retorno = Xml.DeserializeFromXmlNode<RetornoEvento.eSocial>(evento?.retornoEvento);
                // FindAll rather than Find, so every tracked record sharing the same IdEvento
                // receives the result.
                var evtsRetorno = DbEventos.FindAll(e => e.IdEvento == retorno?.retornoEvento?.Id);
                if (evtsRetorno.Count == 0)
                {
                    continue;
                }

                foreach (var evtRetorno in evtsRetorno)
                {
                    // Both values become null when the return lacks them, which also sends the
                    // event to the failure path below.
                    evtRetorno.DataHoraProcessamento = retorno?.retornoEvento?.processamento?.dhProcessamento;
                    evtRetorno.NrRecibo = retorno?.retornoEvento?.recibo?.nrRecibo;

                    // A missing receipt marks the event as failed; only events with a receipt have
                    // totalizers extracted.
                    if (String.IsNullOrEmpty(evtRetorno.NrRecibo))
                    {
                        RetornoEventosFalhos.Add(new RetornoEventoBundle(retorno, evtRetorno));
                    }
                    else
                    {
                        ExtrairRetornoTot(evtRetorno, evento, tots);
                    }
                }
            }

            // Saves processing time and receipt on every tracked event, including ones with no
            // match in the response.
            using (EsocialMsgEventosModel dbEventosModel = new EsocialMsgEventosModel())
            {
                dbEventosModel.Gravar(DbEventos);
            }

            //atualiza o registro dos eventos EsocialMsgEventosRetornos
            if (tots.Count > 0)
            {
                // Rows are saved grouped by event; Gravar is called for each event even when its
                // group is empty.
                using (var dbRetModel = new EsocialMsgEventoRetornoModel())
                {
                    foreach (var evento in DbEventos)
                    {
                        // Matches by reference, because NovoRegRetorno stores the same record
                        // object the rows were built for.
                        var regsEvento = tots.FindAll(reg => reg.DbEvento == evento);
                        dbRetModel.Gravar(regsEvento);
                    }
                }
            }

            // Occurrences are saved once per failed event, linked through the event's database Id.
            if (RetornoEventosFalhos.Count > 0)
            {
                using (var eventosOcorrModel = new EsocialMsgEventosOcorrenciasModel())
                {
                    foreach (var falho in RetornoEventosFalhos)
                    {
                        // A failed event with no occurrence list is skipped, leaving no occurrence
                        // rows for it.
                        var ocorrencias = falho.RetornoEvento.retornoEvento?.processamento?.ocorrencias;
                        if (ocorrencias == null)
                        {
                            continue;
                        }

                        var eventosOcorrencias = new List<EsocialMsgEventosOcorrencias>();

                        foreach (var ocor in ocorrencias)
                        {
                            // Rewrites the description in place before it is copied into the row.
                            SimplificarDescricaoOcorrencia(ocor);

                            // The numeric code is narrowed to short for the row.
                            eventosOcorrencias.Add(new EsocialMsgEventosOcorrencias()
                            {
                                IdEsocialMsgEvento = falho.DbEvento.Id,

                                Tipo = ocor.tipo,
                                Codigo = (short)ocor.codigo,
                                Descricao = ocor.descricao,
                                Localizacao = ocor.localizacao
                            });
                        }

                        eventosOcorrModel.Gravar(eventosOcorrencias);
                    }
                }

            }
        }

        /// <summary>
        /// Only events of types 1200, 1210, 2299 and 2399 with totalizers are handled; all other
        /// types and totalizer kinds other than S5001, S5002 and S5003 are ignored.
        /// </summary>
        private void ExtrairRetornoTot(EsocialMsgEvento dbEvento, RetornoProcessamentoLote.eSocialRetornoProcessamentoLoteEventosRetornoEventosEvento evento, List<EsocialMsgEventoRetorno> tots)
        {
            if (evento?.tot == null) return;

            switch (dbEvento.TipoEvento)
            {
                case 1200:
                case 1210:
                case 2299:
                case 2399:
                    // Both start null and are filled by reference with the worker's registration
                    // and category, used to pick this worker's entries from each totalizer.
                    string matricula = null;
                    string categoria = null;

                    using (FuncionariosModel funcModel = new FuncionariosModel())
                    {
                        funcModel.ObterMatriculaCategoria(dbEvento.IdRegistroWelralix, ref matricula, ref categoria);
                    }

                    // One event may carry several totalizers, each dispatched by its tipo.
                    foreach (var tot in evento.tot)
                    {
                        switch (tot.tipo)
                        {
                            case "S5001":
                                ExtrairRetornoTot5001(dbEvento, tot.Any, matricula, categoria, tots);
                                break;
                            case "S5002":
                                ExtrairRetornoTot5002(dbEvento, tot.Any, matricula, categoria, tots);
                                break;
                            case "S5003":
                                ExtrairRetornoTot5003(dbEvento, tot.Any, matricula, categoria, tots);
                                break;
                        }
                    }
                    break;
            }
        }

        /// <summary>
        /// Reads S5001 with the simplified-version classes, without the version check the other two
        /// use; yields contribution rows from infoCpCalc and, per lotacao, base rows and
        /// third-party rows for this worker.
        /// </summary>
        private void ExtrairRetornoTot5001(EsocialMsgEvento dbEvento, System.Xml.XmlElement xmlEvento, string matricula, string categoria, List<EsocialMsgEventoRetorno> tots)
        {
            if (xmlEvento == null) return;

            var evt = Xml.DeserializeFromXmlNode<Welralix.Sped.Esocial.VersaoSimplificada.S5001.eSocial>(xmlEvento);
            var tipoEvento = (short)5001;
            EsocialMsgEventoRetorno regRetorno;
            // Every row of this totalizer shares the competence date of its period.
            var dtCompetencia = PerApurToDate(evt.evtBasesTrab.ideEvento.perApur);

            var infoCpCalc = evt.evtBasesTrab.infoCpCalc;
            if (infoCpCalc != null)
            {
                foreach (var item in infoCpCalc)
                {
                    regRetorno = NovoRegRetorno(dbEvento, dtCompetencia, tipoEvento);
                    // The contribution code string becomes TipoValor; a non-numeric code makes
                    // Int32.Parse throw.
                    regRetorno.TipoValor = Int32.Parse(item.tpCR);
                    regRetorno.Valor = item.vrCpSeg;
                    regRetorno.ValorDesconto = item.vrDescSeg;
                    tots.Add(regRetorno);
                }
            }

            var ideEstabLot = evt.evtBasesTrab.infoCp?.ideEstabLot;
            if (ideEstabLot != null)
            {
                foreach (var lot in ideEstabLot)
                {
                    // Department is the number after a leading D, case-insensitive: "D12" gives
                    // 12, "d7" gives 7, any other code gives 0, and "DX" makes Int32.Parse throw.
                    var depto = 0;
                    if (!String.IsNullOrEmpty(lot.codLotacao))
                    {
                        if (lot.codLotacao.Substring(0, 1).ToUpper() == "D")
                            depto = Int32.Parse(lot.codLotacao.Substring(1));
                    }

                    foreach (var categIncid in lot.infoCategIncid)
                    {
                        // An entry is kept when its registration equals the worker's, or when it
                        // has no registration and its category matches: registration "" with
                        // category "101" is kept for a worker in category 101.
                        if (categIncid.matricula != matricula && (!String.IsNullOrEmpty(categIncid.matricula) || categIncid.codCateg != categoria)) continue;

                        var infoBaseCS = categIncid.infoBaseCS;
                        if (infoBaseCS != null)
                        {
                            foreach (var item in infoBaseCS)
                            {
                                regRetorno = NovoRegRetorno(dbEvento, dtCompetencia, tipoEvento);
                                regRetorno.CodDepto = depto;
                                // TipoValor joins the two codes as digits: tpValor 11 with ind13 1
                                // gives "111", stored as 111.
                                regRetorno.TipoValor = int.Parse(string.Format("{0}{1}", item.tpValor, item.ind13));
                                regRetorno.Valor = item.valor;
                                tots.Add(regRetorno);
                            }
                        }

                        var calcTerc = categIncid.calcTerc;
                        if (calcTerc != null)
                        {
                            foreach (var item in calcTerc)
                            {
                                // Third-party rows set no CodDepto, unlike the base rows above.
                                regRetorno = NovoRegRetorno(dbEvento, dtCompetencia, tipoEvento);
                                regRetorno.TipoValor = int.Parse(item.tpCR);
                                regRetorno.Valor = item.vrCsSegTerc;
                                regRetorno.ValorDesconto = item.vrDescTerc;
                                tots.Add(regRetorno);
                            }

                        }
                    }
                }
            }
        }

        /// <summary>
        /// Reads S5002 with the simplified or the full classes, chosen from the namespace of the
        /// element.
        /// </summary>
        private void ExtrairRetornoTot5002(EsocialMsgEvento dbEvento, System.Xml.XmlElement xmlEvento, string matricula, string categoria, List<EsocialMsgEventoRetorno> tots)
        {
            if (xmlEvento == null) return;

            EsocialMsgEventoRetorno regRetorno;
            var tipoEvento = (short)5002;

            if (RetornoVersaoSimplificada(xmlEvento))
            {
                var evt = Xml.DeserializeFromXmlNode<Welralix.Sped.Esocial.VersaoSimplificada.S5002.eSocial>(xmlEvento);
                var dtCompetencia = PerApurToDate(evt.evtIrrfBenef.ideEvento.perApur);

                // Each dmDev is kept when its category matches the worker's or converts to 0;
                // Convert.ToInt32 gives 0 for null and throws for non-numeric text.
                foreach (var dmDev in evt.evtIrrfBenef.ideTrabalhador.dmDev)
                {
                    /* não é preciso validar por matrícula 
                     * (a matrícula não consta como elemento de ideTrabalhador no 5002)
                     */

                    if (dmDev.codCateg != categoria && Convert.ToInt32(dmDev.codCateg) != 0) continue;

                    foreach (var infoIr in dmDev.infoIR)
                    {
                        regRetorno = NovoRegRetorno(dbEvento, dtCompetencia, tipoEvento);
                        // Each IR entry becomes one row whose TipoValor is its converted tpInfoIR.
                        regRetorno.TipoValor = Convert.ToInt32(infoIr.tpInfoIR);
                        regRetorno.Valor = infoIr.valor;
                        tots.Add(regRetorno);
                    }
                }
            }
            else
            {
                var evt = Xml.DeserializeFromXmlNode<Welralix.Sped.Esocial.VersaoCompleta.S5002.eSocial>(xmlEvento);
                var dtCompetencia = PerApurToDate(evt.evtIrrfBenef.ideEvento.perApur);

                // Each infoIrrf is kept when its category matches the worker's or is empty.
                foreach (var infoIrrf in evt.evtIrrfBenef.infoIrrf)
                {
                    /* não é preciso validar por matrícula 
                     * (a matrícula não consta como elemento de ideTrabalhador no 5002)
                     */

                    if (infoIrrf.codCateg != categoria && !String.IsNullOrEmpty(infoIrrf.codCateg)) continue;

                    foreach (var item in infoIrrf.basesIrrf)
                    {
                        regRetorno = NovoRegRetorno(dbEvento, dtCompetencia, tipoEvento);
                        regRetorno.TipoValor = (int)item.tpValor;
                        regRetorno.Valor = item.valor;
                        tots.Add(regRetorno);
                    }

                    // Withheld tax rows carry only ValorDesconto, leaving Valor unset.
                    foreach (var item in infoIrrf.irrf)
                    {
                        regRetorno = NovoRegRetorno(dbEvento, dtCompetencia, tipoEvento);
                        regRetorno.TipoValor = Int32.Parse(item.tpCR);
                        regRetorno.ValorDesconto = item.vrIrrfDesc; 
                        tots.Add(regRetorno);
                    }
                }
            }
        }

        /// <summary>
        /// Reads S5003 with the simplified or the full classes; in both, base rows carry the
        /// department, while deposits appear as extra rows in the simplified form and as a separate
        /// list in the full form.
        /// </summary>
        private void ExtrairRetornoTot5003(EsocialMsgEvento dbEvento, System.Xml.XmlElement xmlEvento, string matricula, string categoria, List<EsocialMsgEventoRetorno> tots)
        {
            if (xmlEvento == null) return;

            EsocialMsgEventoRetorno regRetorno;
            var tipoEvento = (short)5003;

            if (RetornoVersaoSimplificada(xmlEvento))
            {
                var evt = Xml.DeserializeFromXmlNode<Welralix.Sped.Esocial.VersaoSimplificada.S5003.eSocial>(xmlEvento);
                var dtCompetencia = PerApurToDate(evt.evtBasesFGTS.ideEvento.perApur);

                // Walks establishment, then lotacao, then worker entries; department and worker
                // filter follow the same rules as in S5001.
                foreach (var ideEstab in evt.evtBasesFGTS.infoFGTS.ideEstab)
                {
                    foreach (var ideLotacao in ideEstab.ideLotacao)
                    {
                        var depto = 0;
                        if (!String.IsNullOrEmpty(ideLotacao.codLotacao))
                        {
                            if (ideLotacao.codLotacao.Substring(0, 1).ToUpper() == "D")
                                depto = Int32.Parse(ideLotacao.codLotacao.Substring(1));
                        }

                        foreach (var infoTrabFGTS in ideLotacao.infoTrabFGTS)
                        {
                            if (infoTrabFGTS.matricula != matricula && (!String.IsNullOrEmpty(infoTrabFGTS.matricula) || infoTrabFGTS.codCateg != categoria)) continue;

                            // A missing base list is treated as empty, so a worker entry without
                            // bases adds nothing.
                            var infoBaseFGTSbasePerApur = infoTrabFGTS.infoBaseFGTS?.basePerApur ?? Enumerable.Empty<Welralix.Sped.Esocial.VersaoSimplificada.S5003.eSocialEvtBasesFGTSInfoFGTSIdeEstabIdeLotacaoInfoTrabFGTSInfoBaseFGTSBasePerApur>();

                            foreach (var item in infoBaseFGTSbasePerApur)
                            {
                                regRetorno = NovoRegRetorno(dbEvento, dtCompetencia, tipoEvento);
                                regRetorno.CodDepto = depto;
                                regRetorno.TipoValor = (int)item.tpValor; //(1 = BCFGTS referente a remuneração normal, 2 = BCFGTS referente a 13o Paureacute;lquida, 5 = BCFGTS referente ao Termo de Rescisão, 6 = BCFGTS referente aos Dispensados sem Justaacute; Causa, quando não houver FGTS sobre 13o anterior, 7 = BCFGTS referente a 13o Paureacute;lquida, incidente sobre as ferias gozadas, 9 = BCFGTS referente ao TSVE, 31 = BCFGTS para o Depósito por Força de Decisão Judicial Notificada, 32 = BCFGTS para o Depósito por Força de Decisão Judicial, 33 = BCFGTS para o Depósito por Parcelas Atrasadas)
                                regRetorno.Valor = item.remFGTS; 
                                tots.Add(regRetorno);

                                // A deposit row is added only when the deposit value is present
                                // and nonzero, with TipoValor shifted by 40: tpValor 1 gives 41,
                                // tpValor 31 gives 71.
                                if (item.dpsFGTSSpecified & item.dpsFGTS != 0m)
                                {
                                    regRetorno = NovoRegRetorno(dbEvento, dtCompetencia, tipoEvento);
                                    regRetorno.CodDepto = depto;
                                    regRetorno.TipoValor = item.tpValor + 40;
                                    regRetorno.Valor = item.dpsFGTS;
                                    tots.Add(regRetorno);
                                }

                            }
                        }
                    }

                }
            }
            else
            {
                // Full form: bases come per establishment and lotacao, and deposits come in
                // infoDpsFGTS, outside the lotacao loop.
                var evt = Xml.DeserializeFromXmlNode<Welralix.Sped.Esocial.VersaoCompleta.S5003.eSocial>(xmlEvento);
                var dtCompetencia = PerApurToDate(evt.evtBasesFGTS.ideEvento.perApur);

                var infoFGTSideEstabLot = evt.evtBasesFGTS.infoFGTS?.ideEstabLot ?? Enumerable.Empty<Welralix.Sped.Esocial.VersaoCompleta.S5003.eSocialEvtBasesFGTSInfoFGTSIdeEstabLot>();

                foreach (var ideEstabLot in infoFGTSideEstabLot )
                {
                    var depto = 0;
                    if (!String.IsNullOrEmpty(ideEstabLot.codLotacao))
                    {
                        if (ideEstabLot.codLotacao.Substring(0, 1).ToUpper() == "D")
                            depto = Int32.Parse(ideEstabLot.codLotacao.Substring(1));
                    }

                    foreach (var infoTrabFGTS in ideEstabLot.infoTrabFGTS)
                    {
                        if (infoTrabFGTS.matricula != matricula && (!String.IsNullOrEmpty(infoTrabFGTS.matricula) || infoTrabFGTS.codCateg != categoria)) continue;

                        var infoBaseFGTSbasePerApur = infoTrabFGTS.infoBaseFGTS?.basePerApur ?? Enumerable.Empty<Welralix.Sped.Esocial.VersaoCompleta.S5003.eSocialEvtBasesFGTSInfoFGTSIdeEstabLotInfoTrabFGTSInfoBaseFGTSBasePerApur>();

                        foreach (var item in infoBaseFGTSbasePerApur)
                        {
                            regRetorno = NovoRegRetorno(dbEvento, dtCompetencia, tipoEvento);
                            regRetorno.CodDepto = depto;
                            regRetorno.TipoValor = (int)item.tpValor; //(31 = BCFGTS para o Depósito por Força de Decisão Judicial Notificada, 32 = BCFGTS para o Depósito por Força de Decisão Judicial, 33 = BCFGTS para o Depósito por Parcelas Atrasadas)
                            regRetorno.Valor = item.remFGTS; 
                            tots.Add(regRetorno);
                        }
                    }
                }

                // A missing deposit list is treated as empty; deposit rows set no CodDepto and use
                // tpDps as TipoValor.
                var infoFGTSinfoDpsFGTS = evt.evtBasesFGTS.infoFGTS?.infoDpsFGTS ?? Enumerable.Empty<Welralix.Sped.Esocial.VersaoCompleta.S5003.eSocialEvtBasesFGTSInfoFGTSInfoTrabDps>();

                foreach (var infoTrabFGTSinfoDpsFGTS in infoFGTSinfoDpsFGTS)
                {
                    // Same worker filter as for the bases.
                    if (infoTrabFGTSinfoDpsFGTS.matricula != matricula && (!String.IsNullOrEmpty(infoTrabFGTSinfoDpsFGTS.matricula) || infoTrabFGTSinfoDpsFGTS.codCateg != categoria)) continue;

                    foreach (var item in infoTrabFGTSinfoDpsFGTS.dpsPerApur)
                    {
                        regRetorno = NovoRegRetorno(dbEvento, dtCompetencia, tipoEvento);
                        regRetorno.TipoValor = (int)item.tpDps;
                        regRetorno.Valor = item.dpsFGTS;
                        tots.Add(regRetorno);
                    }
                }
            }
        }

        /// <summary>
        /// Takes the last path segment of the element's namespace URI and tests its prefix: a
        /// namespace ending in /v_S_01_01_00 gives true, one ending in /v02_05_00 gives false; an
        /// empty or relative namespace makes new Uri throw.
        /// </summary>
        private bool RetornoVersaoSimplificada(System.Xml.XmlElement xmlEvento)
        {
            var ns = xmlEvento.NamespaceURI;
            var uri = new Uri(ns);
            var lastSegment = uri.Segments.Last();

            return lastSegment.StartsWith("v_S_01");
        }

        /// <summary>
        /// Turns a period into the first day of a month: "2023-11" gives 1 November 2023, "2023"
        /// gives 1 December 2023, and empty or any other length gives DateTime.MinValue.
        /// </summary>
        private DateTime PerApurToDate(string perApur)
        {
            if (String.IsNullOrEmpty(perApur)) return DateTime.MinValue;

            if (perApur.Length == 7)
            {
                /* formato anomes. Ex: 2017-02 */
                return new DateTime(
                    Int32.Parse(perApur.Substring(0, 4)),
                    Int32.Parse(perApur.Substring(5, 2)),
                    1);
            }
            else
            {
                if (perApur.Length == 4)
                {
                    /* formato anual-13. Ex: 2017 */
                    return new DateTime(
                        Int32.Parse(perApur.Substring(0, 4)), 
                        12, 
                        1);
                }
            }

            return DateTime.MinValue;
        }

        /// <summary>
        /// Fills the fields every totalizer row shares; callers then set type, values and, for some
        /// rows, the department.
        /// </summary>
        private EsocialMsgEventoRetorno NovoRegRetorno(EsocialMsgEvento dbEvento, DateTime dtCompetencia, short tipoEvento)
        {
            var reg = new EsocialMsgEventoRetorno();

            // This reference is what groups the rows per event when they are saved.
            reg.DbEvento = dbEvento;
            reg.FuncionarioID = dbEvento.IdRegistroWelralix;
            reg.DtCompetencia = dtCompetencia;
            reg.TipoEvento = tipoEvento;

            return reg;
        }

        /* Torna a ocorrência mais compreensível */
        private void SimplificarDescricaoOcorrencia(RetornoEvento.TOcorrenciasOcorrencia ocor)
        {
            // Only code 17 is rewritten; other codes, or a code 17 text without the expected
            // markers, keep the original description.
            switch (ocor.codigo)
            {
                case 17: //Erro de XML não aderente ao leiaute
                    //Exemplo v11: "The 'http://www.esocial.gov.br/schema/evt/evtBasesTrab/v_S_01_01_00:ideEmpregador' element is not declared."
                    //Exemplo v10: "The element 'eSocial/retornoProcessamentoLoteEventos/retornoEventos/evento/retornoEvento/evtBasesTrab/ideEmpregador' in namespace 'http://www.esocial.gov.br/schema/retorno/evt/evtBasesTrab/v_S_01_00_00' has already been declared."
                    
                    string descO = ocor.descricao;

                    // First form: takes the text after the colon following "schema/" up to the
                    // next quote, so an element named ideEmpregador becomes "O campo
                    // ‘ideEmpregador’ está inválido."
                    if (descO.Contains("The 'http://www.esocial.gov.br/"))
                    {
                        int iniV11 = descO.IndexOf("schema/");
                        if (iniV11 < 0) return;
                        iniV11 = descO.IndexOf(":", iniV11);
                        if (iniV11 < 0) return;
                        iniV11++;
                        int fimV11 = descO.IndexOf("'", iniV11);
                        if (fimV11 < 0) return;

                        string strV11 = descO.Substring(iniV11, fimV11 - iniV11);
                        ocor.descricao = "O campo ‘" + strV11 + "’ está inválido.";
                    }
                    else
                    {
                        const string busV10 = " in namespace 'http://www.esocial.gov.br/";
                        int iniV10 = descO.IndexOf(busV10);
                        if (iniV10 < 0) return;

                        int fimV10 = descO.IndexOf("'", iniV10 + busV10.Length);
                        if (fimV10 < 0) return;

                        // The length includes the closing quote, so the removed text ends right
                        // after the namespace.
                        string strV10 = descO.Substring(iniV10, fimV10 - iniV10 + 1);
                        ocor.descricao = descO.Replace(strV10, String.Empty);
                    }

                    break;
            }
        }

        /// <summary>
        /// Returns false with no message when there is no request tree or no client, and false with
        /// the message when the call fails; otherwise the result depends on saving to the database.
        /// </summary>
        public bool EnviarLoteAoServico(out string mensagemErro)
        {
            RetornoEnvioXml = null;
            RetornoEnvio = null;
            ProtocoloEnvio = String.Empty;
            mensagemErro = null;

            // Batches loaded from the database cannot be sent again, since their request tree is
            // not rebuilt.
            if (_lote == null) return false; //esse lote veio do gerenciador, não foi criado pelo programa

            ServicoEnviarLoteEventosClient servicoEnviar = _gerenciadorLote.InstanciarServicoEnvio();
            if (servicoEnviar == null) return false;

            XDocument docLoteEnvio = Xml.SerializeToXDoc(_lote);
            // The serialized request is kept even when the call below fails.
            LoteEnvioXml = docLoteEnvio.Root;

            // Only timeout and communication-related exceptions are turned into a message; any
            // other exception propagates after the finally block.
            try
            {
                servicoEnviar.Open();
                RetornoEnvioXml = servicoEnviar.EnviarLoteEventos(docLoteEnvio.Root);
            }
            catch (TimeoutException exception)
            {
                mensagemErro = exception.Message;
            }
            catch (FaultException<ExceptionDetail> exception)
            {
                mensagemErro = exception.Detail.Message;
            }
            catch (FaultException exception)
            {
                mensagemErro = exception.Message;
            }
            catch (CommunicationException exception)
            {
                mensagemErro = exception.Message;
            }
            finally
            {
                // A faulted channel is aborted, since closing it would throw.
                if (servicoEnviar.State == CommunicationState.Faulted) servicoEnviar.Abort();
                else servicoEnviar.Close();
            }

            // A failed call leaves the return properties null and the protocol empty.
            if (!String.IsNullOrEmpty(mensagemErro)) return false;

            RetornoEnvio = Xml.DeserializeFromXNode<RetornoEnvioLoteEventos.eSocial>(RetornoEnvioXml);

            // A return without a protocol leaves it empty, which makes GravarEnvioNoBd return
            // false below.
            SetProtocoloEnvio(RetornoEnvio?.retornoEnvioLoteEventos?.dadosRecepcaoLote?.protocoloEnvio ?? String.Empty);
            CodRespostaEnvio = RetornoEnvio?.retornoEnvioLoteEventos?.status?.cdResposta ?? 0;
            DescRespostaEnvio = RetornoEnvio?.retornoEnvioLoteEventos?.status?.descResposta ?? String.Empty;

            //quando o cod=201 e o lote está vazio: é o artifício ‘envio fictício', para atualizar os status dos eventos rejeitados para 'gerado' 
            if (DbEventos.Count == 0 && CodRespostaEnvio == 201) return true;

            if (!GravarEnvioNoBd()) return false;

            return true;
        }

        /// <summary>
        /// Needs ProtocoloEnvio, set by a successful send or by loading from the database; unlike
        /// sending, it also works for loaded batches.
        /// </summary>
        public bool ConsultarLoteDoServico(out string mensagemErro)
        {
            RetornoProcessamentoXml = null;
            RetornoProcessamento = null;
            mensagemErro = null;

            ServicoConsultarLoteEventosClient servicoConsulta = _gerenciadorLote.InstanciarServicoConsulta();
            if (servicoConsulta == null) return false;

            ConsultaLoteEventos.eSocial eSocialSolicitacao = new ConsultaLoteEventos.eSocial();
            eSocialSolicitacao.consultaLoteEventos = new ConsultaLoteEventos.eSocialConsultaLoteEventos();
            // An empty protocol is sent as is; nothing here checks for it.
            eSocialSolicitacao.consultaLoteEventos.protocoloEnvio = ProtocoloEnvio;

            XDocument docSolicitacao = Xml.SerializeToXDoc(eSocialSolicitacao);

            try
            {
                servicoConsulta.Open();
                RetornoProcessamentoXml = servicoConsulta.ConsultarLoteEventos(docSolicitacao.Root);
            }
            catch (TimeoutException exception)
            {
                mensagemErro = exception.Message;
            }
            catch (FaultException<ExceptionDetail> exception)
            {
                mensagemErro = exception.Detail.Message;
            }
            catch (FaultException exception)
            {
                mensagemErro = exception.Message;
            }
            catch (CommunicationException exception)
            {
                mensagemErro = exception.Message;
            }
            finally
            {
                if (servicoConsulta.State == CommunicationState.Faulted) servicoConsulta.Abort();
                else servicoConsulta.Close();
            }

            if (!String.IsNullOrEmpty(mensagemErro)) return false;

            // The raw response is written to the file before it is parsed.
            if (!String.IsNullOrEmpty(CaminhoXmlRetornoProcessamento)) RetornoProcessamentoXml.Save(CaminhoXmlRetornoProcessamento);

            RetornoProcessamento = Xml.DeserializeFromXNode<RetornoProcessamentoLote.eSocial>(RetornoProcessamentoXml);
            CodRespostaProcessamento = RetornoProcessamento?.retornoProcessamentoLoteEventos?.status?.cdResposta ?? 0;
            DescRespostaProcessamento = RetornoProcessamento?.retornoProcessamentoLoteEventos?.status?.descResposta ?? String.Empty;
            TempoEstimadoConclusaoProcessamentoEmSegundos = RetornoProcessamento?.retornoProcessamentoLoteEventos?.status?.tempoEstimadoConclusao ?? 0;

            // The call returns true once the service answers, even when the response holds no
            // events and nothing is written.
            GravarProcessamentoNoBd();

            return true;
        }
    }
}
