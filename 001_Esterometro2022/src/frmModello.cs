/*
 * Imports purchase invoices with foreign counterparties from the parcellazione database for the
 * quarter shown in lblPeriodo, and manages the sales and purchases grids of the form. The fields
 * of basModulo are the state that every step shares. For each header record, SvuotaDati clears
 * them, the import fills them from the record and from the sezionale and VAT code lookups, the
 * formal checks set ERRORI, and AggiungiRiga appends the result as a row of the purchases
 * DataTable. Clearing must come before filling, and adding the row must come last. The error label
 * and the text filters work over the same DataTables that back the two grids.
 */
using System;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Data;
using System.Linq;
using System.Text.RegularExpressions;
using ADODB;
using Janus.Windows.GridEX;

namespace Esterometro2022
{	
    public partial class frmModello : System.Windows.Forms.Form
    {
        /// <summary>
        /// Runs the whole purchase import for the selected quarter, and cmdImportaAcquisti_Click
        /// calls it. Each header record that passes the country and document-type filters becomes
        /// one row of the purchases list. The parcellazione database must open first, or nothing is
        /// read.
        /// </summary>
        private void ImportDaParcellazioneAcquisti()
        {
            // Set by any record that passes the country filter, even one the document type then
            // skips. At the end it decides between calling ApriLog and showing the nothing-found
            // message.
            bool Trovati = false;
            Recordset r = new Recordset();
            try
            {
                // When the database cannot be opened, the user is asked to update parcellazione
                // and the import stops before any query.
                if (!basModulo.ApriDBParcellazione())
                {
                    Interaction.MsgBox("Versione di Mondo Abaco Parcellazione non aggiornata, per procedere con l'import aggiornare prima Mondo Abaco Parcellazione", MsgBoxStyle.Information, "Controllo:");
                    return;
                }

                string Sezionale;
                // 2019 NUOVO PERIODO PER IMPORT FATTURE DA PARCELLAZIONE
                string Where = "";
                // Passed as true only for the first record checked by
                // ErroriControlloFormaleTestata. It is set to false right after that call, so
                // every later record passes false.
                bool Inserisci = true;
                string Messaggio = "";
                string DataQuery1 = "";
                string DataQuery2 = "";

                // Maps the quarter label to the first and last day of that 2022 quarter, written
                // month/day/year for the # date literals. For example, "II trimestre" gives
                // 4/1/2022 to 6/30/2022, and the >= and <= include both days.
                switch (lblPeriodo.Text ?? "")
                {
                    case "I trimestre":
                        {
                            DataQuery1 = "1/1/2022";
                            DataQuery2 = "3/31/2022";
                            break;
                        }

                    case "II trimestre":
                        {
                            DataQuery1 = "4/1/2022";
                            DataQuery2 = "6/30/2022";
                            break;
                        }

                    case "III trimestre":
                        {
                            DataQuery1 = "7/1/2022";
                            DataQuery2 = "9/30/2022";
                            break;
                        }

                    case "IV trimestre":
                        {
                            DataQuery1 = "10/1/2022";
                            DataQuery2 = "12/31/2022";
                            break;
                        }
                }

                Where = " AND DATAOPERAZIONE>=#" + DataQuery1 + "# AND DATAOPERAZIONE<=#" + DataQuery2 + "#";

                // Reads the purchase headers of the current company in that range, ordered by
                // NTESTATA. The keyset cursor gives the RecordCount that sizes the progress bar.
                r.Open("SELECT * FROM TESTATEDOCACQ Where CodiceAz = " + basModulo.CodiceAz + Where + " Order By NTESTATA", basModulo.BaseParcellazione, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly);
                try
                {
                    // Each progress-bar update is wrapped so a missing or failing status panel
                    // never stops the import. The extra 10 keeps the bar short of full while
                    // records are read, because it grows by one per record.
                    stbModello.Panels["pgbTempo"].Visible = true;
                    stbModello.Panels["pgbTempo"].ProgressBarMaxValue = r.RecordCount + 10;
                    stbModello.Panels["pgbTempo"].ProgressBarValue = 0;
                }
                catch (Exception)
                {
                }

                while (!r.EOF)
                {
                    // Clears the previous record's values from basModulo so that no field or
                    // amount slot carries over into this one.
                    SvuotaDati();
                    // Holds the "/SIGLA" suffix appended to the invoice number below, or "" when
                    // the section has no sigla or the code is not numeric.
                    Sezionale = TrovaSezionaleParcellazione(Conversions.ToString(r.Fields["SEZIONALE"].Value));
                    bool Importa = true;

                    // SOLO CONTROPARTI ESTERE
                    if (!Information.IsDBNull(r.Fields["SIGLAESTERO"].Value))
                    {
                        // Only foreign counterparties pass: an empty sigla or "IT" skips the
                        // record. A null SIGLAESTERO does not skip it, and its country then falls
                        // back to "IT" just below.
                        if (Strings.Len(r.Fields["SIGLAESTERO"].Value) == 0 || Operators.ConditionalCompareObjectEqual(r.Fields["SIGLAESTERO"].Value, "IT", false))
                            Importa = false;
                    }

                    if (Importa)
                    {
                        Trovati = true;

                        // 2019
                        if (!Information.IsDBNull(r.Fields["SIGLAESTERO"].Value))
                            basModulo.CF_IdFiscaleIVA_IdPaese = Conversions.ToString(r.Fields["SIGLAESTERO"].Value);
                        // After this line IdPaese is never empty, so the length checks on it below
                        // always hold.
                        if (Strings.Len(basModulo.CF_IdFiscaleIVA_IdPaese) == 0)
                            basModulo.CF_IdFiscaleIVA_IdPaese = "IT";

                        // !!! FILTRO FATTURE !!!
                        // *** Acquisti ***
                        // 1=TD01        Fattura
                        // 2=TD04        Nota di credito
                        object TipoDoc = r.Fields["TIPODOC"].Value;
                        // "A" keeps TD01 only when the country is "IT"; for any other country
                        // TipoDocumento is left as "". "N" gives TD04 whatever the country, and
                        // any other type skips the record.
                        if (Operators.ConditionalCompareObjectEqual(TipoDoc, "A", false)) // Fattura di Acquisto
                        {
                            basModulo.TipoDocumento = "TD01";
                            if (Strings.Len(basModulo.CF_IdFiscaleIVA_IdPaese) > 0) // 2019 FILTRO
                            {
                                if (Strings.StrComp(basModulo.CF_IdFiscaleIVA_IdPaese, "IT", CompareMethod.Binary) != 0)
                                    basModulo.TipoDocumento = "";
                            }
                        }
                        else if (Operators.ConditionalCompareObjectEqual(TipoDoc, "N", false)) 
                            basModulo.TipoDocumento = "TD04";
                        else
                            Importa = false;
                    }

                    if (Importa)
                    {
                        // The new id is one past the highest IDTESTATA already in the purchases
                        // list. That includes rows added earlier in this same run, so each row
                        // gets a fresh id.
                        basModulo.IDTESTATA = IDTESTATALibera(true);

                        // CONTROPARTE
                        if (!Information.IsDBNull(r.Fields["PARTITAIVA"].Value))
                            basModulo.CF_IdFiscaleIVA_IdCodice = Conversions.ToString(r.Fields["PARTITAIVA"].Value);
                        if (!Information.IsDBNull(r.Fields["CODICEFISCALE"].Value))
                            basModulo.CF_CodiceFiscale = Conversions.ToString(r.Fields["CODICEFISCALE"].Value);
                        // Denomination and address lose their CR/LF pairs, and Mid(..., 1, n)
                        // keeps at most n characters: 80 here, 60 for the address and comune, 8
                        // for the civic number.
                        if (!Information.IsDBNull(r.Fields["RAGIONESOCIALE"].Value))
                            basModulo.CF_Denominazione = Strings.Mid(Strings.Replace(Conversions.ToString(r.Fields["RAGIONESOCIALE"].Value), "\r\n", "", 1, -1, CompareMethod.Binary), 1, 80); // 2019
                        basModulo.CF_Cognome = "";
                        basModulo.CF_Nome = "";

                        if (!Information.IsDBNull(r.Fields["INDIRIZZO"].Value))
                            basModulo.CF_Sede_Indirizzo = Strings.Mid(Strings.Replace(Conversions.ToString(r.Fields["INDIRIZZO"].Value), "\r\n", "", 1, -1, CompareMethod.Binary), 1, 60);
                        if (!Information.IsDBNull(r.Fields["NUMEROCIVICO"].Value))
                            basModulo.CF_Sede_NumeroCivico = Strings.Mid(Conversions.ToString(r.Fields["NUMEROCIVICO"].Value), 1, 8);
                        if (!Information.IsDBNull(r.Fields["CAP"].Value))
                            basModulo.CF_Sede_CAP = Conversions.ToString(r.Fields["CAP"].Value);
                        if (!Information.IsDBNull(r.Fields["COMUNE"].Value))
                            basModulo.CF_Sede_Comune = Strings.Mid(Conversions.ToString(r.Fields["COMUNE"].Value), 1, 60);
                        if (!Information.IsDBNull(r.Fields["PROVINCIA"].Value))
                            basModulo.CF_Sede_Provincia = Conversions.ToString(r.Fields["PROVINCIA"].Value);
                        // The seat country takes the counterparty country, which is never empty
                        // here, so the "IT" default is always replaced.
                        basModulo.CF_Sede_Nazione = "IT";
                        if (Strings.Len(basModulo.CF_IdFiscaleIVA_IdPaese) > 0)
                            basModulo.CF_Sede_Nazione = basModulo.CF_IdFiscaleIVA_IdPaese; // 2019

                        // SvuotaDati already emptied these fields. The record carries no
                        // permanent-establishment or fiscal-representative data.
                        basModulo.CF_StabileOrganizzazione_Indirizzo = "";
                        basModulo.CF_StabileOrganizzazione_NumeroCivico = "";
                        basModulo.CF_StabileOrganizzazione_CAP = "";
                        basModulo.CF_StabileOrganizzazione_Comune = "";
                        basModulo.CF_StabileOrganizzazione_Provincia = "";
                        basModulo.CF_StabileOrganizzazione_Nazione = "";
                        basModulo.CF_RappresentanteFiscale_IdPaese = "";
                        basModulo.CF_RappresentanteFiscale_IdCodice = "";
                        basModulo.CF_RappresentanteFiscale_Denominazione = "";
                        basModulo.CF_RappresentanteFiscale_Nome = "";
                        basModulo.CF_RappresentanteFiscale_Cognome = "";

                        // Formatting as a short date and converting back drops any time part; for
                        // example, 3/15/2022 10:30 becomes 3/15/2022 at midnight.
                        basModulo.Data = Conversions.ToDate(Strings.FormatDateTime(Conversions.ToDate(r.Fields["DATAFATTURA"].Value), DateFormat.ShortDate));
                        basModulo.DataRegistrazione = Conversions.ToDate(Strings.FormatDateTime(Conversions.ToDate(r.Fields["DATAOPERAZIONE"].Value), DateFormat.ShortDate));
                        // For example, NUMEROFATTURA 15 with sezionale "/B" gives "15/B"; with no
                        // sigla the number stays "15".
                        basModulo.Numero = Conversions.ToString(Operators.ConcatenateObject(r.Fields["NUMEROFATTURA"].Value, Sezionale));
                        basModulo.Rettifica_IdFile = "";
                        basModulo.Rettifica_Posizione = 0;

                        basModulo.ERRORI = false;
                        // Messaggio identifies the document and is handed to the row check below.
                        Messaggio = "Documento: " + basModulo.TipoDocumento + " nr. " + basModulo.Numero + " del " + Conversions.ToString(basModulo.Data);
                        basModulo.ERRORI = basModulo.ErroriControlloFormaleTestata(lblPeriodo.Text, Inserisci);
                       
                        Inserisci = false;

                        // *** Importi righi ***
                        int i = 0;
                        // Reads the five VAT lines into slots 0 to 4, where field suffix i + 1
                        // maps to slot i. A line is taken when IMPONIBILE is not null and taxable
                        // amount plus tax plus rate is not zero. For example, IMPONIBILE2=100,
                        // IMPOSTA2=22, ALIQUOTA2=22 fill slot 1 with 100, 22, 22 and the Natura of
                        // CODIVA2. Slots that are skipped stay as SvuotaDati cleared them.
                        do
                        {
                            if (!Information.IsDBNull(r.Fields["IMPONIBILE" + Conversions.ToString(i + 1)].Value))
                            {
                                if (Conversions.ToDecimal(r.Fields["IMPONIBILE" + Conversions.ToString(i + 1)].Value) + Conversions.ToDecimal(r.Fields["IMPOSTA" + Conversions.ToString(i + 1)].Value) + Conversions.ToDecimal(r.Fields["ALIQUOTA" + Conversions.ToString(i + 1)].Value) != 0m)
                                {
                                    basModulo.ImponibileImporto[i] = Conversions.ToDecimal(r.Fields["IMPONIBILE" + Conversions.ToString(i + 1)].Value);
                                    basModulo.Imposta[i] = Conversions.ToDecimal(r.Fields["IMPOSTA" + Conversions.ToString(i + 1)].Value);
                                    basModulo.Aliquota[i] = Conversions.ToDecimal(r.Fields["ALIQUOTA" + Conversions.ToString(i + 1)].Value);
                                    basModulo.Natura[i] = CodiceIVAParcellazioneNatura(Conversions.ToString(r.Fields["CODIVA" + Conversions.ToString(i + 1)].Value));
                                    basModulo.Detraibile[i] = 0m;
                                    basModulo.Deducibile[i] = false;
                                    basModulo.EsigibilitaIVA[i] = "";
                                }
                            }

                            i++;
                        }
                        while (i <= 4);
                        // If the header check already found errors, the flag stays true but the
                        // row check still runs for this document. Otherwise the row check alone
                        // sets the flag.
                        if (!basModulo.ERRORI)
                        {
                            basModulo.ERRORI = basModulo.ErroriControlloFormaleRighi(lblPeriodo.Text, Messaggio);
                        }
                        else
                        {
                            basModulo.ErroriControlloFormaleRighi(lblPeriodo.Text, Messaggio);
                        }

                        // ==================================================================================
                        AggiungiRiga(false, false, true, true);
                    }

                    try
                    {
                        // The bar advances once per record read, whether it was imported or
                        // skipped.
                        stbModello.Panels["pgbTempo"].ProgressBarValue = stbModello.Panels["pgbTempo"].ProgressBarValue + 1;
                    }
                    catch (Exception)
                    {
                    }

                    r.MoveNext();
                }

                // Closing the recordset here, before the log or the message box, releases the
                // cursor whether or not anything was found; the count is kept for the progress bar.
                int NumeroRecord = r.RecordCount;
                r.Close();
                r = null;
                // ApriLog is called only when at least one foreign record passed the country
                // filter; otherwise the user is told that nothing was found.
                if (Trovati)
                {
                    basModulo.ApriLog();
                }
                else
                {
                    Interaction.MsgBox("Non è stato trovato nessun documento da importare", MsgBoxStyle.Information, "Controllo:");
                }

                try
                {
                    // Fills the bar, hides it and resets it to zero with the same maximum as
                    // before.
                    stbModello.Panels["pgbTempo"].ProgressBarValue = stbModello.Panels["pgbTempo"].ProgressBarMaxValue;
                    stbModello.Panels["pgbTempo"].Visible = false;
                    stbModello.Panels["pgbTempo"].ProgressBarMaxValue = NumeroRecord + 10;
                    stbModello.Panels["pgbTempo"].ProgressBarValue = 0;
                }
                catch (Exception)
                {
                }
            }
            catch (Exception ex)
            {
                // Any failure while opening or reading the records ends the import here. Rows
                // added before the failure stay in the grid; a recordset still open is closed.
                if (r != null && r.State == (int)ObjectStateEnum.adStateOpen)
                    r.Close();
                // The method name goes with the message so the report shows where the failure
                // happened.
                basGestioneErrore.GestioneERRORE(0, ex.Message, "ImportDaParcellazioneAcquisti");
            }
        }

        /// <summary>
        /// Shows the error label when any row of the sales or purchases grid has ERRORI true, and
        /// hides it otherwise. Each loop stops at its first such row. On failure the default cursor
        /// is restored and the form is re-enabled before the error is reported.
        /// </summary>
        public void AccendiLBLAnomalie()
        {
            try
            {
                // The label is hidden first, so it reflects only the rows present now.
                stbModello.Panels["lblPresenzaDiErrori"].Visible = false;
                GridEXRow Riga;
                int Passo = 0;
                for (Passo = 0; Passo < rptcListaVendite.RecordCount; Passo++)
                {
                    Riga = rptcListaVendite.GetRow(Passo);
                    // The cell value is compared as an object with true, so a null or false cell
                    // does not light the label.
                    if (Operators.ConditionalCompareObjectEqual(Riga.Cells["ERRORI"].Value, true, false))
                    {
                        stbModello.Panels["lblPresenzaDiErrori"].Visible = true;
                        break;
                    }
                }

                for (Passo = 0; Passo < rptcListaAcquisti.RecordCount; Passo++)
                {
                    Riga = rptcListaAcquisti.GetRow(Passo);
                    if (Operators.ConditionalCompareObjectEqual(Riga.Cells["ERRORI"].Value, true, false))
                    {
                        stbModello.Panels["lblPresenzaDiErrori"].Visible = true;
                        break;
                    }
                }
            }
            catch (Exception ex)
            {
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
                Enabled = true;
                basGestioneErrore.GestioneERRORE(0, ex.Message, Text + " - AccendiLBLAnomalie");
            }
        }

        /// <summary>
        /// Checking the box shows the Janus automatic filter row with condition drop-downs on the
        /// sales grid; unchecking removes the row and its buttons. The purchases handler below does
        /// the same for its own grid.
        /// </summary>
        private void chkAttivaFiltroVendite_CheckedChanged(object sender, EventArgs e)
        {
            if (chkAttivaFiltroVendite.Checked)
            {
                rptcListaVendite.FilterMode = Janus.Windows.GridEX.FilterMode.Automatic;
                rptcListaVendite.FilterRowButtonStyle = Janus.Windows.GridEX.FilterRowButtonStyle.ConditionOperatorDropDown;
            }
            else
            {
                rptcListaVendite.FilterMode = Janus.Windows.GridEX.FilterMode.None;
                rptcListaVendite.FilterRowButtonStyle = Janus.Windows.GridEX.FilterRowButtonStyle.NoFilter;
            }
        }

        private void chkAttivaFiltroAcquisti_CheckedChanged(object sender, EventArgs e)
        {
            if (chkAttivaFiltroAcquisti.Checked)
            {
                rptcListaAcquisti.FilterMode = Janus.Windows.GridEX.FilterMode.Automatic;
                rptcListaAcquisti.FilterRowButtonStyle = Janus.Windows.GridEX.FilterRowButtonStyle.ConditionOperatorDropDown;
            }
            else
            {
                rptcListaAcquisti.FilterMode = Janus.Windows.GridEX.FilterMode.None;
                rptcListaAcquisti.FilterRowButtonStyle = Janus.Windows.GridEX.FilterRowButtonStyle.NoFilter;
            }
        }


        /// <summary>
        /// Every text change re-applies the counterparty-name filter at once.
        /// </summary>
        private void txtFiltroVendite_TextChanged(object sender, EventArgs e)
        {
            AttivaFiltroVendite();
        }

        private void txtFiltroAcquisti_TextChanged(object sender, EventArgs e)
        {
            AttivaFiltroAcquisti();
        }


        /// <summary>
        /// Returns "/" plus the SIGLA of section Sez in the fatturazione database, or "" when there
        /// is none. It sets SezionaleFE when the section's TIPO is "Fatture elettroniche". For
        /// example, section 3 with sigla "B" gives "/B".
        /// </summary>
        public string TrovaSezionaleFatturazione(string Sez)
        {
            var rtn = "";
            // Reset before the numeric check, so a non-numeric code or an unknown section leaves
            // it false.
            SezionaleFE = false;
            // A non-numeric code returns "" at once, without querying the database.
            if (!Information.IsNumeric(Sez))
                return rtn;
            try
            {
                // 2020 ELIMINATO FILTRO X POSSIBILI ERRORI AVVENUTI IN PASSATO
                Recordset ss = new Recordset();
                ss.Open("SELECT * FROM SEZIONALI WHERE CodiceAz=" + basModulo.CodiceAz + " AND CodiceSezionale=" + Sez + "", basModulo.BaseFatturazione, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly);
                if (!ss.EOF)
                {
                    if (!Information.IsDBNull(ss.Fields["SIGLA"].Value))
                    {
                        if (Strings.Len(ss.Fields["SIGLA"].Value) > 0)
                            rtn = Conversions.ToString(Operators.ConcatenateObject("/", ss.Fields["SIGLA"].Value));
                    }

                    // The comparison is on the whole TIPO text, so any other type leaves
                    // SezionaleFE false.
                    if (Operators.ConditionalCompareObjectEqual(ss.Fields["TIPO"].Value, "Fatture elettroniche", false))
                        SezionaleFE = true;
                }
                ss.Close();
                ss = null;
            }
            catch (Exception ex)
            {
                // After a failure the method still returns whatever rtn held, which is "" unless
                // the sigla was already read.
                basGestioneErrore.GestioneERRORE(0, ex.Message, "TrovaSezionaleFatturazione");
            }
            return rtn;
        }

        // 2019 nuova funzione sezionali PARCELLAZIONE
        public string TrovaSezionaleParcellazione(string Sez)
        {
            // Follows the same steps as TrovaSezionaleFatturazione but against BaseParcellazione.
            // The import uses its result as the suffix of the invoice number.
            var rtn = "";
            SezionaleFE = false;
            if (!Information.IsNumeric(Sez))
                return rtn;
            try
            {
                // 2020 ELIMINATO FILTRO X POSSIBILI ERRORI AVVENUTI IN PASSATO
                Recordset ss = new Recordset();
                ss.Open("SELECT * FROM SEZIONALI WHERE CodiceAz=" + basModulo.CodiceAz + " AND CodiceSezionale=" + Sez + "", basModulo.BaseParcellazione, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly);
                if (!ss.EOF)
                {
                    if (!Information.IsDBNull(ss.Fields["SIGLA"].Value))
                    {
                        if (Strings.Len(ss.Fields["SIGLA"].Value) > 0)
                            rtn = Conversions.ToString(Operators.ConcatenateObject("/", ss.Fields["SIGLA"].Value));
                    }

                    if (Operators.ConditionalCompareObjectEqual(ss.Fields["TIPO"].Value, "Fatture elettroniche", false))
                        SezionaleFE = true;
                }
                ss.Close();
                ss = null;
            }
            catch (Exception ex)
            {
                // As in the fatturazione lookup, a failure is reported and the suffix read so far,
                // or "", is returned.
                basGestioneErrore.GestioneERRORE(0, ex.Message, "TrovaSezionaleParcellazione");
            }
            return rtn;
        }

        // Set by the sezionale lookups: the last one found is of electronic invoices.
        public bool SezionaleFE;

        private void cmdImportaAcquisti_Click(object sender, EventArgs e)
        {
            ImportDaParcellazioneAcquisti();
        }

        // Clears the document and the amount slots of basModulo before each imported record.
        public void SvuotaDati()
        {
            // Each chained assignment gives every field on its line the same value.
            basModulo.TipoDocumento = basModulo.Numero = basModulo.Rettifica_IdFile = "";
            basModulo.IDTESTATA = basModulo.Rettifica_Posizione = 0;
            basModulo.Data = basModulo.DataRegistrazione = default;
            basModulo.ERRORI = false;
            basModulo.CF_IdFiscaleIVA_IdPaese = basModulo.CF_IdFiscaleIVA_IdCodice = basModulo.CF_CodiceFiscale = basModulo.CF_Denominazione = basModulo.CF_Cognome = basModulo.CF_Nome = "";
            basModulo.CF_Sede_Indirizzo = basModulo.CF_Sede_NumeroCivico = basModulo.CF_Sede_CAP = basModulo.CF_Sede_Comune = basModulo.CF_Sede_Provincia = basModulo.CF_Sede_Nazione = "";
            basModulo.CF_StabileOrganizzazione_Indirizzo = basModulo.CF_StabileOrganizzazione_NumeroCivico = basModulo.CF_StabileOrganizzazione_CAP = "";
            basModulo.CF_StabileOrganizzazione_Comune = basModulo.CF_StabileOrganizzazione_Provincia = basModulo.CF_StabileOrganizzazione_Nazione = "";
            basModulo.CF_RappresentanteFiscale_IdPaese = basModulo.CF_RappresentanteFiscale_IdCodice = basModulo.CF_RappresentanteFiscale_Denominazione = "";
            basModulo.CF_RappresentanteFiscale_Nome = basModulo.CF_RappresentanteFiscale_Cognome = "";
            // Array.Clear resets each slot to its default: 0 for the decimal amounts and rates,
            // false for Deducibile, and null for the string slots. The sums in AggiungiRiga
            // therefore count only the lines filled for the current record.
            foreach (Array righi in new Array[] { basModulo.ImponibileImporto, basModulo.Imposta, basModulo.Aliquota, basModulo.Natura, basModulo.Detraibile, basModulo.Deducibile, basModulo.EsigibilitaIVA })
                Array.Clear(righi, 0, righi.Length);
        }

        /// <summary>
        /// true picks the purchases grid. Both grids must be bound to a DataTable, or the cast
        /// fails.
        /// </summary>
        private DataTable Elenco(bool Acquisti)
        {
            return (DataTable)(Acquisti ? rptcListaAcquisti : rptcListaVendite).DataSource;
        }

        /// <summary>
        /// The next free header id of the purchases (true) or sales list: one past the highest, 1 when empty.
        /// </summary>
        public int IDTESTATALibera(bool Acquisti)
        {
            // For example, ids 3 and 7 give 8; an empty table makes Compute return DBNull, which
            // gives 1.
            object Massimo = Elenco(Acquisti).Compute("MAX(IDTESTATA)", "");
            return Information.IsDBNull(Massimo) ? 1 : Conversions.ToInteger(Massimo) + 1;
        }

        /// <summary>
        /// The Natura of a VAT code of the parcellazione database, or "" when it has none.
        /// </summary>
        public string CodiceIVAParcellazioneNatura(string CodiceIVA)
        {
            // The ? placeholder takes CodiceIVA as a positional parameter, so the code is passed
            // as a value rather than built into the SQL text. Only the first matching row is read.
            Command c = new Command { ActiveConnection = basModulo.BaseParcellazione, CommandText = "SELECT NATURA FROM CODICIIVA WHERE CODICE = ?" };
            object Parametri = new object[] { CodiceIVA };
            Recordset r = c.Execute(out _, ref Parametri);
            string Natura = r.EOF || Information.IsDBNull(r.Fields["NATURA"].Value) ? "" : Conversions.ToString(r.Fields["NATURA"].Value);
            r.Close();
            return Natura;
        }

        /// <summary>
        /// Adds the current document of basModulo as a row of the purchases (Acquisti) or sales list;
        /// AccendiAnomalie then refreshes the error label. Every caller adds a new row, so Modifica and
        /// Sostituisci are always false and are not read.
        /// </summary>
        public void AggiungiRiga(bool Modifica, bool Sostituisci, bool Acquisti, bool AccendiAnomalie)
        {
            // Values are added by position, so their order must match the columns of the
            // DataTable. The two amounts are sums of the five slots; for example, lines of 100 and
            // 50 give 150.
            Elenco(Acquisti).Rows.Add(basModulo.IDTESTATA, basModulo.TipoDocumento, basModulo.Numero, basModulo.Data, basModulo.DataRegistrazione,
                basModulo.CF_Denominazione, basModulo.CF_IdFiscaleIVA_IdPaese, basModulo.ImponibileImporto.Sum(), basModulo.Imposta.Sum(), basModulo.ERRORI);
            // The import passes true, so the label is refreshed after every row it adds.
            if (AccendiAnomalie)
                AccendiLBLAnomalie();
        }

        public void AttivaFiltroVendite()
        {
            // false picks the sales table, and the filter uses the text currently in its box.
            Filtra(Elenco(false), txtFiltroVendite.Text);
        }

        public void AttivaFiltroAcquisti()
        {
            Filtra(Elenco(true), txtFiltroAcquisti.Text);
        }

        // Shows only the rows whose counterparty name holds the text, in any case; no text shows all.
        private static void Filtra(DataTable Lista, string Testo)
        {
            // Brackets around [, ], * and % make them literal in the LIKE pattern, and single
            // quotes are doubled to stay inside the string literal. For example, "50%" becomes
            // "50[%]" and "L'Arte" becomes "L''Arte".
            string Cerca = Regex.Replace(Testo, @"[\[\]*%]", "[$0]").Replace("'", "''");
            // The filter is set on the DefaultView, so it changes which rows the bound grid shows
            // and leaves the rows of the table untouched.
            Lista.DefaultView.RowFilter = Testo.Length == 0 ? "" : "DENOMINAZIONE LIKE '%" + Cerca + "%'";
        }
    }
}
