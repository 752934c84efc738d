using System;
using System.Collections.Generic;
using System.Configuration;
using System.Data;
using ADODB;

namespace CU2017
{
    /// <summary>
    /// The database of the declaration named in the program's settings, read through ADODB.
    /// </summary>
    internal static class Dati
    {
        internal static string CodiceAz
        {
            get { return ConfigurationManager.AppSettings["CodiceAz"]; }
        }

        internal static int IdFrontespizio
        {
            get { return int.Parse(ConfigurationManager.AppSettings["IdFrontespizio"]); }
        }

        internal static Connection ApriConnessione()
        {
            var connessione = new Connection();
            connessione.Open(ConfigurationManager.AppSettings["Connessione"]);
            return connessione;
        }

        /// <summary>Runs sql with the values bound, in order, to its ? marks.</summary>
        internal static Recordset Esegui(Connection connessione, string sql, params object[] valori)
        {
            var comando = new Command { ActiveConnection = connessione, CommandText = sql };
            foreach (object valore in valori)
                comando.Parameters.Append(comando.CreateParameter("", valore is string ? DataTypeEnum.adVarWChar : DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, valore));
            return comando.Execute();
        }

        /// <summary>The rows of the recordset as a table, which it closes.</summary>
        internal static DataTable Tabella(Recordset righe)
        {
            var tabella = new DataTable();
            foreach (Field campo in righe.Fields)
                tabella.Columns.Add(campo.Name, typeof(object));
            for (; !righe.EOF; righe.MoveNext())
            {
                DataRow riga = tabella.NewRow();
                foreach (Field campo in righe.Fields)
                    riga[campo.Name] = campo.Value;
                tabella.Rows.Add(riga);
            }
            righe.Close();
            return tabella;
        }

        /// <summary>The fields of the first row as text, each empty when there is no row.</summary>
        internal static string[] PrimaRiga(Recordset righe)
        {
            var valori = new List<string>();
            foreach (Field campo in righe.Fields)
                valori.Add(righe.EOF ? "" : Convert.ToString(campo.Value));
            righe.Close();
            return valori.ToArray();
        }
    }
}
