/*
 * Holds the program's shared state as static fields: the chosen list and quarter, the settings,
 * the two ADODB connections and the fields of the one document being imported, with five amount
 * slots. The two check methods read only these fields, so they must be filled before a check is
 * run. ErroriControlloFormaleTestata with Inserisci true empties the log file. Both checks then
 * append one line per fault through ScriviLog and return whether any fault was found, and ApriLog
 * shows that file in a read-only window.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using ADODB;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace Esterometro2022
{
    static class basModulo
    {
        // The list (V sales, A purchases) and the quarter chosen in frmPeriodo
        public static string Periodo;
        public static string Elenco;

        // The settings and the two databases
        public static string CodiceAz;
        public static string DBParcellazione;
        public static Connection BaseParcellazione;
        public static Connection BaseFatturazione;
        /// <summary>
        /// The log file sits beside the executable; every check writes to this one file, and
        /// ApriLog reads it back.
        /// </summary>
        public static readonly string FileLog = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LogEsterometro2022.txt");

        // The document being imported
        public static string TipoDocumento, Numero, Rettifica_IdFile;
        public static int IDTESTATA, Rettifica_Posizione;
        public static DateTime Data, DataRegistrazione;
        public static bool ERRORI;
        public static string CF_IdFiscaleIVA_IdPaese, CF_IdFiscaleIVA_IdCodice, CF_CodiceFiscale, CF_Denominazione, CF_Cognome, CF_Nome;
        public static string CF_Sede_Indirizzo, CF_Sede_NumeroCivico, CF_Sede_CAP, CF_Sede_Comune, CF_Sede_Provincia, CF_Sede_Nazione;
        public static string CF_StabileOrganizzazione_Indirizzo, CF_StabileOrganizzazione_NumeroCivico, CF_StabileOrganizzazione_CAP,
            CF_StabileOrganizzazione_Comune, CF_StabileOrganizzazione_Provincia, CF_StabileOrganizzazione_Nazione;
        public static string CF_RappresentanteFiscale_IdPaese, CF_RappresentanteFiscale_IdCodice, CF_RappresentanteFiscale_Denominazione,
            CF_RappresentanteFiscale_Nome, CF_RappresentanteFiscale_Cognome;

        // Its five amount slots
        public static decimal[] ImponibileImporto = new decimal[5], Imposta = new decimal[5], Aliquota = new decimal[5], Detraibile = new decimal[5];
        public static string[] Natura = new string[5], EsigibilitaIVA = new string[5];
        public static bool[] Deducibile = new bool[5];

        public static bool ApriDBParcellazione()
        {
            try
            {
                // BaseParcellazione is replaced even when the open then fails, so after a false
                // return it holds a connection that is not open.
                BaseParcellazione = new Connection();
                BaseParcellazione.Open("Data Source=" + DBParcellazione);
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// Checks the header of the current document and logs each fault; Inserisci starts the log
        /// afresh. True when there is any fault.
        /// </summary>
        public static bool ErroriControlloFormaleTestata(string Periodo, bool Inserisci)
        {
            // Only this call clears the log; header checks with false and every row check append
            // to what is already there.
            if (Inserisci)
                File.WriteAllText(FileLog, "");
            var errori = new List<string>();
            // Example: "II trimestre" has index 1, so inizio is 1 April 2022 (month 3*1+1 = 4). A
            // label not in the array gives index -1 and month -2, which makes the DateTime
            // constructor throw ArgumentOutOfRangeException.
            var inizio = new DateTime(2022, 3 * Array.IndexOf(new[] { "I trimestre", "II trimestre", "III trimestre", "IV trimestre" }, Periodo) + 1, 1);
            // Strings.Len gives 0 for null as well as for "", so a field that was never set counts
            // as missing.
            if (Strings.Len(TipoDocumento) == 0)
                errori.Add("tipo documento non indicato");
            if (Strings.Len(Numero) == 0)
                errori.Add("numero non indicato");
            // The range is half-open: the first day of the quarter passes and the first day of the
            // next one fails. For example, 1 July 2022 fails for the II trimestre.
            if (Data < inizio || Data >= inizio.AddMonths(3))
                errori.Add("data fuori dal " + Periodo);
            if (Strings.Len(CF_IdFiscaleIVA_IdPaese) == 0)
                errori.Add("paese della controparte non indicato");
            // Either the VAT code or the fiscal code is enough.
            if (Strings.Len(CF_IdFiscaleIVA_IdCodice) == 0 && Strings.Len(CF_CodiceFiscale) == 0)
                errori.Add("partita IVA o codice fiscale della controparte non indicati");
            // A name passes as Denominazione alone or as both Cognome and Nome; a surname without
            // a first name, or the reverse, is a fault.
            if (Strings.Len(CF_Denominazione) == 0 && (Strings.Len(CF_Cognome) == 0 || Strings.Len(CF_Nome) == 0))
                errori.Add("denominazione o cognome e nome della controparte non indicati");
            // All four of these seat fields are required, while the street number and the province
            // are not checked.
            if (Strings.Len(CF_Sede_Indirizzo) == 0 || Strings.Len(CF_Sede_CAP) == 0 || Strings.Len(CF_Sede_Comune) == 0 || Strings.Len(CF_Sede_Nazione) == 0)
                errori.Add("indirizzo, CAP, comune o nazione della sede della controparte non indicati");
            // Every fault line starts with this header text, for example "Documento: TD04 nr. 88/P
            // del <date>: ...", with the date written by Conversions.ToString.
            return ScriviLog("Documento: " + TipoDocumento + " nr. " + Numero + " del " + Conversions.ToString(Data), errori);
        }

        /// <summary>
        /// Checks the five amount slots and logs each fault after Messaggio. True when there is any fault.
        /// </summary>
        public static bool ErroriControlloFormaleRighi(string Periodo, string Messaggio)
        {
            var errori = new List<string>();
            bool importi = false;
            for (int i = 0; i <= 4; i++)
            {
                // A slot whose taxable amount, tax and rate are all zero counts as empty and is
                // skipped, and its Natura is not looked at.
                if (ImponibileImporto[i] == 0m && Imposta[i] == 0m && Aliquota[i] == 0m)
                    continue;
                importi = true;
                // A slot that is not empty needs exactly one of a rate or a nature: 100 at 0% with
                // N2.1 passes, 100 at 0% with no nature fails, and 100 at 22% with N2.1 fails.
                if (Aliquota[i] == 0m && Strings.Len(Natura[i]) == 0)
                    errori.Add("rigo " + (i + 1) + ": natura non indicata senza aliquota");
                if (Aliquota[i] != 0m && Strings.Len(Natura[i]) > 0)
                    errori.Add("rigo " + (i + 1) + ": natura indicata con aliquota");
            }
            // When all five slots are empty, the document gets the single fault "nessun importo".
            if (!importi)
                errori.Add("nessun importo");
            return ScriviLog(Messaggio, errori);
        }

        /// <summary>
        /// Appends one line per fault, in the form "Messaggio: fault". An empty list writes nothing
        /// and returns false.
        /// </summary>
        private static bool ScriviLog(string Messaggio, List<string> errori)
        {
            foreach (string errore in errori)
                File.AppendAllText(FileLog, Messaggio + ": " + errore + Environment.NewLine);
            return errori.Count > 0;
        }

        public static void ApriLog()
        {
            // The window is modeless and reads the log only once, when it is built, so checks made
            // later do not show in it.
            var frmLog = new Form { Text = "Log del controllo formale", Size = new Size(640, 400), StartPosition = FormStartPosition.CenterScreen };
            frmLog.Controls.Add(new TextBox { Multiline = true, ReadOnly = true, ScrollBars = ScrollBars.Both, WordWrap = false, Dock = DockStyle.Fill, Text = File.ReadAllText(FileLog) });
            frmLog.Show();
        }
    }
}
