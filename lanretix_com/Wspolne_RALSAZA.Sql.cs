using System;
using System.Data;
using System.Data.SqlClient;

namespace lanretix_com
{
    public partial class Wspolne_RALSAZA
    {
        /// <summary>
        /// Fills tabela with the result of sql on mycon, replacing its rows and columns, and returns
        /// true. On an error the table keeps what it held, the error text is shown through blad
        /// (when pokaz_blad is set) and false is returned.
        /// </summary>
        public static bool sql_Select(SqlConnection mycon, bool pokaz_blad, DataTable tabela, string sql, string opis_bledu, SqlTransaction transakcja = null, int timeout = 30, string db = null)
        {
            DataTable wynik = new DataTable();
            try
            {
                using (SqlCommand cmd = new SqlCommand(sql, mycon, transakcja))
                using (SqlDataAdapter adapter = new SqlDataAdapter(cmd))
                {
                    cmd.CommandTimeout = timeout;
                    adapter.Fill(wynik);
                }
            }
            catch (Exception ex)
            {
                if (pokaz_blad)
                    blad(opis_bledu, ex, mycon, db);
                return false;
            }
            // A table bound to a grid keeps its columns when the new ones are the same, so the grid
            // only sees its rows replaced.
            bool ten_sam_uklad = tabela.Columns.Count == wynik.Columns.Count;
            for (int i = 0; ten_sam_uklad && i < wynik.Columns.Count; i++)
                ten_sam_uklad = tabela.Columns[i].ColumnName == wynik.Columns[i].ColumnName && tabela.Columns[i].DataType == wynik.Columns[i].DataType;
            if (ten_sam_uklad)
                tabela.Clear();
            else
                tabela.Reset();
            tabela.Merge(wynik);
            return true;
        }

        /// <summary>
        /// The text blad shows: opis_par and, when szczegoly is set, the exception's message and the
        /// server and database it happened on.
        /// </summary>
        public static string blad_opis(string opis_par, Exception ex, SqlConnection mycon, string db, bool szczegoly)
        {
            string opis = opis_par;
            if (!szczegoly)
                return opis;
            if (ex != null)
                opis += NewLine() + "Opis błędu: " + ex.Message;
            if (mycon != null)
                opis += NewLine() + "Serwer: " + mycon.DataSource + ", baza danych: " + (string.IsNullOrEmpty(db) ? mycon.Database : db);
            return opis;
        }
    }
}
