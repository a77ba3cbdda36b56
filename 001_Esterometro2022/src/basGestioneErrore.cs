using Microsoft.VisualBasic;

namespace Esterometro2022
{
    static class basGestioneErrore
    {
        // Tells the user of the error; the caption says where it happened.
        public static void GestioneERRORE(int Codice, string Messaggio, string Dove)
        {
            Interaction.MsgBox("Errore " + Codice + ": " + Messaggio, MsgBoxStyle.Critical, "Errore in " + Dove);
        }
    }
}
