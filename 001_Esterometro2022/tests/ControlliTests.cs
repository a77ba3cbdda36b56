/*
 * Tests for the two checks of basModulo. Each test fills the shared static fields with a faultless
 * document through DocumentoCorretto, breaks one thing, and then checks both the returned flag and
 * the lines of the log file.
 */
using System;
using System.IO;
using Xunit;

namespace Esterometro2022.Tests
{
    public class ControlliTests
    {
        // A document of the II trimestre with no fault, one slot at 22%; the log holds an old line.
        static void DocumentoCorretto()
        {
            // Starts from frmModello.SvuotaDati, then sets every field that the header check
            // requires.
            new frmModello().SvuotaDati();
            basModulo.TipoDocumento = "TD04";
            basModulo.Numero = "7";
            basModulo.Data = new DateTime(2022, 5, 3);
            // One assignment fills both the counterpart's country and the nation of its seat.
            basModulo.CF_IdFiscaleIVA_IdPaese = basModulo.CF_Sede_Nazione = "FR";
            basModulo.CF_IdFiscaleIVA_IdCodice = "FR12345678901";
            basModulo.CF_Denominazione = "Dupont Conseil SARL";
            basModulo.CF_Sede_Indirizzo = "Rue de Rivoli";
            basModulo.CF_Sede_CAP = "75001";
            basModulo.CF_Sede_Comune = "Paris";
            basModulo.ImponibileImporto[0] = 100m;
            basModulo.Aliquota[0] = 22m;
            // This old line shows whether a check cleared the log (the header check with Inserisci
            // true) or appended to it (the row check).
            File.WriteAllText(basModulo.FileLog, "vecchio" + Environment.NewLine);
        }

        [Theory]
        [InlineData("", null)]
        [InlineData("TipoDocumento", "tipo documento non indicato")]
        [InlineData("Numero", "numero non indicato")]
        [InlineData("Data", "data fuori dal II trimestre")]
        [InlineData("CF_IdFiscaleIVA_IdPaese", "paese della controparte non indicato")]
        [InlineData("CF_IdFiscaleIVA_IdCodice", "partita IVA o codice fiscale della controparte non indicati")]
        [InlineData("CF_Denominazione", "denominazione o cognome e nome della controparte non indicati")]
        [InlineData("CF_Sede_CAP", "indirizzo, CAP, comune o nazione della sede della controparte non indicati")]
        public void TestataSenzaUnDato(string campo, string errore)
        {
            DocumentoCorretto();
            // Data is a DateTime and cannot be blanked; 1 July 2022 is the first day after the II
            // trimestre, so it must fail.
            if (campo == "Data")
                basModulo.Data = new DateTime(2022, 7, 1);
            else if (campo != "")
                typeof(basModulo).GetField(campo).SetValue(null, "");
            Assert.Equal(errore != null, basModulo.ErroriControlloFormaleTestata("II trimestre", true));
            string[] log = File.ReadAllLines(basModulo.FileLog);
            // Inserisci true has removed the old line, so a faultless document leaves the log
            // empty and each blanked field gives exactly one line.
            Assert.Equal(errore == null ? 0 : 1, log.Length);
            if (errore != null)
                Assert.EndsWith(": " + errore, log[0]);
        }

        [Theory]
        [InlineData(100, 22, "", null)]
        [InlineData(100, 0, "N2.1", null)]
        [InlineData(100, 0, "", "rigo 1: natura non indicata senza aliquota")]
        [InlineData(100, 22, "N2.1", "rigo 1: natura indicata con aliquota")]
        [InlineData(0, 0, "", "nessun importo")]
        public void RegoleDeiRighi(int imponibile, int aliquota, string natura, string errore)
        {
            DocumentoCorretto();
            basModulo.ImponibileImporto[0] = imponibile;
            basModulo.Aliquota[0] = aliquota;
            basModulo.Natura[0] = natura;
            Assert.Equal(errore != null, basModulo.ErroriControlloFormaleRighi("II trimestre", "Documento"));
            // The row check never clears the log, so "vecchio" stays first and any fault follows
            // it with the "Documento" prefix.
            Assert.Equal(errore == null ? new[] { "vecchio" } : new[] { "vecchio", "Documento: " + errore }, File.ReadAllLines(basModulo.FileLog));
        }
    }
}
