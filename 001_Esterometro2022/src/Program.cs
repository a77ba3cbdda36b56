/*
 * Reads the company code and both database paths from the application settings and opens the
 * invoicing database at once. It shows the list form only if the period dialog returns OK, and
 * leaves the parcellazione database to basModulo.ApriDBParcellazione.
 */
using System;
using System.Configuration;
using System.Windows.Forms;
using ADODB;

namespace Esterometro2022
{
    static class Program
    {
        [STAThread]
        static void Main()
        {
            Application.EnableVisualStyles();
            basModulo.CodiceAz = ConfigurationManager.AppSettings["CodiceAz"];
            basModulo.DBParcellazione = ConfigurationManager.AppSettings["DBParcellazione"];
            basModulo.BaseFatturazione = new Connection();
            basModulo.BaseFatturazione.Open("Data Source=" + ConfigurationManager.AppSettings["DBFatturazione"]);
            if (new frmPeriodo().ShowDialog() == DialogResult.OK)
                Application.Run(new frmModello());
        }
    }
}
