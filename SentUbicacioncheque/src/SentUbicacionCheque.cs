/*
 * Inserts, updates and deletes check-location rows in UBICACIONCHEQUE and reads their codes and
 * details back into DataSets. Each write opens its own connection through BD.ABD and starts a
 * named ReadCommitted transaction. It then runs its statement, writes an audit record through the
 * same command, and commits. Insert and update first call Funcion's ExistePrioridad and
 * EstablerPrioridad when the priority is 1. The connection, transaction, adapter and DataSet are
 * instance fields that every call overwrites, and each method closes the connection with Cerrar
 * before it returns.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Data.OleDb;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace SentUbicacioncheque
{
    public class SentUbicacionCheque
    {
        /// <summary>
        /// Holds the text of the most recent statement; each method rebuilds it from scratch.
        /// </summary>
        private string sql;
        private Funcion.Funcion sentFuncion = new Funcion.Funcion();
        private VelneLin.Auditoria auditoria = new VelneLin.Auditoria();
        //variables para la conexion
        private SqlCommand cmd = new SqlCommand();
        private DataSet ds;
        private SqlDataReader dr;
        private SqlDataAdapter da;
        private SqlConnection cnn;
        private SqlTransaction myTrans;
        private string strFecha;
        /// <summary>
        /// Spanish (Paraguay) culture used to parse the current time string in the write methods.
        /// </summary>
        private System.Globalization.CultureInfo formato = new System.Globalization.CultureInfo("es-PY", true);
        private DateTime fecha, b;

        public int Insertar(string numubicacion, string desubicacion, string prioridad, int usugra, int codempresa)
        {
            cnn = new SqlConnection();
            BD.ABD miConexion = new BD.ABD();
            cnn = miConexion.Abrir();
            SqlCommand cmd = cnn.CreateCommand();
            long codigo = 0;

            // The new key is the current maximum codubicacion plus one, so a maximum of 41 gives
            // 42; checked makes a long overflow throw.
            codigo = checked(sentFuncion.Maximo("codubicacion", "ubicacioncheque") + 1L);

            b = DateTime.Parse(Conversions.ToString(DateAndTime.Now), formato);
            strFecha = Conversions.ToString(b);
            // The transaction is named so the rollback below can refer to it by the same name.
            myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "UbicacionChequeInsertar");

            cmd.Connection = cnn;
            cmd.Transaction = myTrans;

            // A non-numeric prioridad throws here, before the try block, so the exception reaches
            // the caller instead of producing 0.
            if (Conversions.ToDouble(prioridad) == 1d)
            {
                // These Funcion calls are not given cmd or myTrans.
                if (sentFuncion.ExistePrioridad("UBICACIONCHEQUE", "CODUBICACION", (long)codempresa, "codempresa", "prioridad"))
                {
                    sentFuncion.EstablerPrioridad("UBICACIONCHEQUE", (long)usugra, codempresa, "CODUSUARIO", "FECGRA", "codempresa", "prioridad");
                }
            }

            try
            {
                sql = "";
                // The key, user and company are concatenated as numbers, while the text values go
                // in as parameters with null turned into an empty string. The server's getdate()
                // fills FECGRA.
                sql = "INSERT INTO UBICACIONCHEQUE (codubicacion, numubicacion, desubicacion, CODUSUARIO, CODEMPRESA, PRIORIDAD, FECGRA) " +
                    " VALUES (" + Conversions.ToString(codigo) + ", @numubicacion, @desubicacion, " + Conversions.ToString(usugra) + "," + Conversions.ToString(codempresa) + ", @prioridad, getdate ())";

                cmd.CommandText = sql;
                cmd.Parameters.AddWithValue("@numubicacion", (object)numubicacion ?? "");
                cmd.Parameters.AddWithValue("@desubicacion", (object)desubicacion ?? "");
                cmd.Parameters.AddWithValue("@prioridad", (object)prioridad ?? "");
                cmd.ExecuteNonQuery();
                // Clearing the parameters lets the audit call reuse cmd. Because cmd still carries
                // myTrans, the audit write commits or rolls back together with the insert.
                cmd.Parameters.Clear();
                //Registro de auditoria
                auditoria.InsertarTabla("Ubicacion de Cheque", numubicacion, desubicacion, (byte)1, (byte)0, (byte)0, (long)usugra, (long)codempresa, cmd);

                myTrans.Commit();
                // Returns the new key; 0 from the catch block signals failure.
                return checked((int)codigo);
            }
            catch (Exception ex)
            {
                // Every failure path returns 0, whether or not the rollback itself succeeds.
                try
                {
                    myTrans.Rollback("UbicacionChequeInsertar");
                }
                catch (SqlException ex2)
                {
                    if (myTrans.Connection != null)
                    {
                        return 0;
                    }
                }
                return 0;
            }
            finally
            {
                // Runs on both success and failure, so the connection opened above is always
                // handed back to Cerrar.
                miConexion.Cerrar(ref cnn);
            }
        }

        /// <summary>
        /// Deletes by codubicacion alone, with no company filter. codempresa is converted only for
        /// the audit record, so a non-numeric value throws inside the try, rolls back the delete
        /// and returns false.
        /// </summary>
        public bool Eliminar(long valor_de_la_clave_primaria, string numubicacion, string desubicacion, long codusuario, string codempresa)
        {
            cnn = new SqlConnection();
            BD.ABD miConexion = new BD.ABD();
            cnn = miConexion.Abrir();
            SqlCommand cmd = cnn.CreateCommand();
            b = DateTime.Parse(Conversions.ToString(DateAndTime.Now), formato);
            strFecha = Conversions.ToString(b);
            myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "UbicacionChequeEliminar");

            cmd.Connection = cnn;
            cmd.Transaction = myTrans;

            try
            {
                sql = "";
                // The long key is concatenated directly into the statement.
                sql = "DELETE FROM UBICACIONCHEQUE WHERE codubicacion = " + Conversions.ToString(valor_de_la_clave_primaria) + "";

                cmd.CommandText = sql;
                cmd.ExecuteNonQuery();
                //Registro de auditoria
                auditoria.InsertarTabla("Ubicacion de Cheque", numubicacion, desubicacion, (byte)0, (byte)0, (byte)1, codusuario, Conversions.ToLong(codempresa), cmd);
                // The audit flags follow a pattern across the three writes: insert passes 1,0,0,
                // update passes 0,1,0 and delete passes 0,0,1.
                myTrans.Commit();

                return true;
            }
            catch (Exception ex)
            {
                try
                {
                    myTrans.Rollback("UbicacionChequeEliminar");
                }
                catch (SqlException ex2)
                {
                    if (myTrans.Connection != null)
                    {
                        return false;
                    }
                }
                return false;
            }
            finally
            {
                miConexion.Cerrar(ref cnn);
            }
        }

        /// <summary>
        /// Finds the row by numubicacion and CODEMPRESA, and leaves numubicacion itself unchanged.
        /// The affected-row count is ignored, so a call that matches no row still commits and
        /// returns true.
        /// </summary>
        public bool Modificar(string numubicacion, string desubicacion, string prioridad, int usugra, int codempresa)
        {
            cnn = new SqlConnection();
            BD.ABD miConexion = new BD.ABD();
            SqlCommand cmd;
            cnn = miConexion.Abrir();
            cmd = cnn.CreateCommand();
            b = DateTime.Parse(Conversions.ToString(DateAndTime.Now), formato);
            strFecha = Conversions.ToString(b);
            myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "UbicacionChequeModificar");

            cmd.Connection = cnn;
            cmd.Transaction = myTrans;

            // Uses the same priority check as Insertar, with the same failure outside the try
            // block for non-numeric input.
            if (Conversions.ToDouble(prioridad) == 1d)
            {
                if (sentFuncion.ExistePrioridad("UBICACIONCHEQUE", "CODUBICACION", (long)codempresa, "codempresa", "prioridad"))
                {
                    sentFuncion.EstablerPrioridad("UBICACIONCHEQUE", (long)usugra, codempresa, "CODUSUARIO", "FECGRA", "codempresa", "prioridad");
                }
            }

            try
            {
                sql = "";
                sql = "UPDATE UBICACIONCHEQUE SET desubicacion=@desubicacion, CODUSUARIO=" + Conversions.ToString(usugra) + ", CODEMPRESA=" + Conversions.ToString(codempresa) + ", PRIORIDAD = @prioridad, FECGRA = GETDATE () WHERE numubicacion=@numubicacion AND CODEMPRESA = " + Conversions.ToString(codempresa) + "";

                cmd.CommandText = sql;
                cmd.Parameters.AddWithValue("@desubicacion", (object)desubicacion ?? "");
                cmd.Parameters.AddWithValue("@prioridad", (object)prioridad ?? "");
                cmd.Parameters.AddWithValue("@numubicacion", (object)numubicacion ?? "");
                cmd.ExecuteNonQuery();
                cmd.Parameters.Clear();
                //Registro de auditoria
                auditoria.InsertarTabla("Ubicacion de Cheque", numubicacion, desubicacion, (byte)0, (byte)1, (byte)0, (long)usugra, (long)codempresa, cmd);
                myTrans.Commit();
                return true;
            }
            catch (Exception ex)
            {
                // Shows the full exception text in a message box before returning false.
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly);

                return false;
            }
            finally
            {
                miConexion.Cerrar(ref cnn);
            }
        }

        /// <summary>
        /// Returns one table of codubicacion values for the company. With no ORDER BY, SQL Server
        /// does not guarantee the row order.
        /// </summary>
        public DataSet DsRecorrerCodigo(long cod_empresa)
        {
            cnn = new SqlConnection();
            BD.ABD miConexion = new BD.ABD();
            cnn = miConexion.Abrir();

            da = new SqlDataAdapter();
            da = new SqlDataAdapter("SELECT codubicacion FROM UBICACIONCHEQUE WHERE CODEMPRESA = " + Conversions.ToString(cod_empresa) + "", cnn);
            ds = new DataSet();
            // Fill runs on the already opened connection, which is closed right afterwards.
            da.Fill(ds);
            miConexion.Cerrar(ref cnn);
            return ds;
        }

        /// <summary>
        /// Looks up a single location by key and company. RTRIM removes trailing padding from the
        /// text columns, and a key with no match yields an empty table rather than an error.
        /// </summary>
        public DataSet DsRecorrerDescripcion(long codigo_de_busqueda, long codigo_empresa)
        {
            cnn = new SqlConnection();
            BD.ABD miConexion = new BD.ABD();
            cnn = miConexion.Abrir();

            da = new SqlDataAdapter();
            sql = "";
            sql = "SELECT rtrim(numubicacion) as numubicacion, rtrim(desubicacion) as desubicacion, PRIORIDAD FROM UBICACIONCHEQUE WHERE codubicacion = " + Conversions.ToString(codigo_de_busqueda) + " AND CODEMPRESA = " + Conversions.ToString(codigo_empresa) + "";

            da = new SqlDataAdapter(sql, cnn);
            ds = new DataSet();
            da.Fill(ds);
            miConexion.Cerrar(ref cnn);
            return ds;
        }
    }
}
