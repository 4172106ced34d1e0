/*
 * Shared static helpers for showing message boxes with a fixed caption. blad passes its inputs to
 * blad_opis to build the error text, shows that text in a critical box and returns it. info shows
 * its text unchanged in an informational box.
 */
using System;
using System.Windows.Forms;
using System.Data.SqlClient;
using Microsoft.VisualBasic;

namespace lanretix_com
{
    public partial class Wspolne_RALSAZA
    {
        public static short[] relacja_dok_typ_fl_grupy = { -1, 10, 4, 10, 4, 11, 5, -1, -1, 12, 13, 12, 13, 12, 7, 9, 8, -1, -1, -1, -1, 6 };

        public static string NewLine()
        {
            return System.Environment.NewLine;
        }

        public static string blad(string opis_par, Exception ex = null, SqlConnection mycon = null, string db = null)
        {
            string tekst = "";
            bool szczegoly = true;

            // With a null opis_par no box is shown and blad returns an empty string.
            if (opis_par != null)
            {
                // A leading "~" is stripped and turns szczegoly off. The length check passes a
                // lone "~" through unchanged, with szczegoly still on.
                if (opis_par.Length > 1 && Microsoft.VisualBasic.Strings.Left(opis_par, 1) == "~")
                {
                    opis_par = opis_par.Substring(1);
                    szczegoly = false;
                }

                tekst = blad_opis(opis_par, ex, mycon, db, szczegoly);
                Interaction.MsgBox(tekst, Microsoft.VisualBasic.MsgBoxStyle.Critical, "Faktura Wewnętrzna dla Subiekt GT");
            }

            return tekst;
        }

        public static void info(string opis_par)
        {
            Interaction.MsgBox(opis_par, Microsoft.VisualBasic.MsgBoxStyle.Information, "Faktura Wewnętrzna dla Subiekt GT");
        }
    }
}
