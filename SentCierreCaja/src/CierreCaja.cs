/*
 * Records a cash-register closing and answers questions about earlier closings. RealizarCierre
 * does its work in one ReadCommitted transaction on a connection from ser.Abrir. It writes the
 * CAJACIERRE header, then one CAJASALDO row per dtSaldo row, then carry-over rows, and ends with a
 * commit or a rollback. The Verificar methods each open their own connection, test whether a
 * matching CAJACIERRE row exists and hand the connection back in finally. The fields sql, cnn,
 * myTrans, cotizacion1, cotizacion2, importe and i are scratch state that every call overwrites,
 * so calls on one instance must not overlap.
 */
using System;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
namespace SentCierreCaja
{
	public class CierreCaja
	{
		/// <summary>
		/// Supplies each method's connection through Abrir and takes it back through Cerrar.
		/// </summary>
		private BD.ABD ser = new BD.ABD();
		/// <summary>
		/// Used only to pick the next closing number from CAJACIERRE.
		/// </summary>
		private Funcion.Funcion max = new Funcion.Funcion();
		private string sql;
		private System.Data.SqlClient.SqlTransaction myTrans;
		private System.Data.SqlClient.SqlCommand cmd;
		private System.Data.DataSet ds;
		private System.Data.SqlClient.SqlDataReader dr;
		private System.Data.SqlClient.SqlDataAdapter da;
		private System.Data.SqlClient.SqlConnection cnn;
		private string strFecha;
		private System.Globalization.CultureInfo formato = new System.Globalization.CultureInfo("es-PY", true);
		private System.DateTime fecha;
		private System.DateTime b;
		private string cotizacion1;
		private string cotizacion2;
		private string importe;
		private int i;
		/// <summary>
		/// Returns true only after the commit. Any failure rolls back, shows a message box and
		/// returns false. fechaCierre goes over as a string parameter, so SQL Server does the
		/// conversion to DATETIME. dtSaldo must have CodMoneda, Cotizacion1, Cotizacion2 and
		/// Importe columns.
		/// </summary>
		public bool RealizarCierre(long numCaja, long codCobrador, long codUsuario, long codEmpresa, string fechaCierre, System.Data.DataTable dtSaldo)
		{
			bool functionReturnValue = false;
			long numCierre;
			System.Data.SqlClient.SqlCommand cmd = new System.Data.SqlClient.SqlCommand();
			cnn = new System.Data.SqlClient.SqlConnection();
			cnn = ser.Abrir();
			numCierre = max.MaximoMas1("NUMCIERRE", "CAJACIERRE", cnn);
			// A zero from MaximoMas1 is replaced by 1, so the closing number is never zero.
			if (numCierre == 0)
				numCierre = 1;
			// Every command below must carry this transaction, because SqlClient rejects commands
			// without it on a connection that has a pending local transaction. The name is reused
			// by the Rollback below.
			myTrans = cnn.BeginTransaction(System.Data.IsolationLevel.ReadCommitted, "CierreCaja");
			cmd.Connection = this.cnn;
			cmd.Transaction = this.myTrans;
			try
			{
				sql = "";
				// The opening date is the date part of this register's latest closing for the
				// company. With no earlier closing, ISNULL falls back to fechaCierre, so a first
				// closing opens and closes on the same date.
				sql = "DECLARE @ULTIMAFECHA AS DATETIME " + "SET @ULTIMAFECHA = (SELECT CONVERT(VARCHAR(10), CC.FECCIERRE, 103) FROM CAJACIERRE CC " + "WHERE CC.NUMCIERRE = (SELECT MAX(CCI.NUMCIERRE) FROM CAJACIERRE CCI WHERE CCI.NUMCAJA = " + numCaja + " AND CCI.CODEMPRESA = " + codEmpresa + "))" + "INSERT INTO CAJACIERRE(NUMCIERRE, NUMCAJA, CODUSUARIO, CODEMPRESA, CODCOBRADOR, " + "FECAPERTURA, FECCIERRE, FECGRA) " + "VALUES(" + numCierre + ", " + numCaja + ", " + codUsuario + ", " + codEmpresa + ", " + codCobrador + ", " + "ISNULL(@ULTIMAFECHA, @FECHACIERRE), " + "@FECHACIERRE, GETDATE()) " + "";
				cmd.CommandText = sql;
				// The Clear inside the loop later removes this parameter; none of the statements
				// after the header insert use it.
				cmd.Parameters.AddWithValue("@FECHACIERRE", (object)fechaCierre ?? DBNull.Value);
				cmd.ExecuteNonQuery();
				// With an empty dtSaldo this loop inserts nothing, and only carry-over rows can be
				// written.
				var loopTo = dtSaldo.Rows.Count - 1;
				for (i = 0; i <= loopTo; i++)
				{
					cotizacion1 = Conversions.ToString(dtSaldo.Rows[i]["Cotizacion1"]);
					cotizacion1 = cotizacion1.Replace(".", "");
					// Turns es-PY style text into a dot-decimal string: "1.234,50" loses its
					// thousands dot to give "1234,50", and the comma then becomes "1234.50". The
					// string is passed as is, and SQL Server converts it.
					cotizacion1 = cotizacion1.Replace(",", ".");
					cotizacion2 = Conversions.ToString(dtSaldo.Rows[i]["Cotizacion2"]);
					cotizacion2 = cotizacion2.Replace(".", "");
					cotizacion2 = cotizacion2.Replace(",", ".");
					importe = Conversions.ToString(dtSaldo.Rows[i]["Importe"]);
					importe = importe.Replace(".", "");
					importe = importe.Replace(",", ".");
					sql = "";
					// The opening balance per currency is that currency's SALDOCIERRE in the
					// closing numbered one below MAX(NUMCIERRE), taken over the whole table. It is
					// 0 when no such row exists.
					sql = "DECLARE @SALDOINICIAL NUMERIC(18,5) " + "SET @SALDOINICIAL = ISNULL((SELECT CS.SALDOCIERRE " + " AS SALDOINICIAL " + "FROM CAJACIERRE C, CAJASALDO CS " + "WHERE C.NUMCIERRE = CS.NUMCIERRE " + "AND C.CODEMPRESA = " + codEmpresa + " AND C.NUMCIERRE = ((SELECT MAX(NUMCIERRE) FROM CAJACIERRE) - 1) " + "AND CS.CODMONEDA = @CODMONEDA ), 0) " + "INSERT INTO CAJASALDO(NUMCIERRE,CODMONEDA, COTIZACION1, COTIZACION2, " + "SALDOINICIAL, SALDOCIERRE) " + "VALUES(" + numCierre + ", @CODMONEDA, @COTIZACION1, @COTIZACION2, " + "@SALDOINICIAL, @IMPORTE) ";
					cmd.CommandText = sql;
					// Clearing on each pass drops @FECHACIERRE and the previous row's values, so
					// the same names can be added again without a duplicate-parameter error.
					cmd.Parameters.Clear();
					cmd.Parameters.AddWithValue("@CODMONEDA", dtSaldo.Rows[i]["CodMoneda"] ?? DBNull.Value);
					cmd.Parameters.AddWithValue("@COTIZACION1", cotizacion1);
					cmd.Parameters.AddWithValue("@COTIZACION2", cotizacion2);
					cmd.Parameters.AddWithValue("@IMPORTE", importe);
					cmd.ExecuteNonQuery();
				}
				sql = "";
				// Carry-over: currencies with a nonzero closing balance in the previous closing
				// that were not declared now get a row with that balance as opening and 0 as
				// closing. The company is codEmpresa.
				sql = "SELECT CS.CODMONEDA, CS.COTIZACION1, CS.COTIZACION2, CS.SALDOCIERRE " + " AS SALDOINICIAL " + "FROM CAJACIERRE C, CAJASALDO CS " + "WHERE(C.NUMCIERRE = CS.NUMCIERRE) " + "AND C.CODEMPRESA = " + codEmpresa + " AND C.NUMCIERRE = ((SELECT MAX(NUMCIERRE) FROM CAJACIERRE) - 1) " + "AND CS.CODMONEDA NOT IN(SELECT CODMONEDA FROM CAJASALDO WHERE NUMCIERRE = C.NUMCIERRE + 1) " + "AND CS.SALDOCIERRE <> 0 ";
				cmd.CommandText = sql;
				// This reader must be closed before any other command runs on the connection; the
				// finally below does that before the batched inserts execute.
				dr = cmd.ExecuteReader();
				try
				{
					// sql restarts empty here, so an empty result leaves it empty and the batch
					// execution below is skipped.
					sql = "";
					while (dr.Read())
					{
						// Each carried currency appends one INSERT, with its values spliced in as
						// text, to a single batch that runs once after the reader is closed.
						cotizacion1 = Conversions.ToString(dr["COTIZACION1"]);
						cotizacion1 = cotizacion1.Replace(".", "");
						cotizacion1 = cotizacion1.Replace(",", ".");
						cotizacion2 = Conversions.ToString(dr["COTIZACION2"]);
						cotizacion2 = cotizacion2.Replace(".", "");
						cotizacion2 = cotizacion2.Replace(",", ".");
						importe = Conversions.ToString(dr["SALDOINICIAL"]);
						importe = importe.Replace(".", "");
						importe = importe.Replace(",", ".");
						// ***************************************
						// SE TIENEN QUE RECUPERAR AQUELLOS 
						// SALDOS QUE NO SE HAN DECLARADO 
						// ***************************************
						sql = sql + "INSERT INTO CAJASALDO(NUMCIERRE,CODMONEDA, COTIZACION1, COTIZACION2, SALDOINICIAL, SALDOCIERRE) " + "VALUES(" + numCierre + ", " + dr["CODMONEDA"] + ", " + cotizacion1 + ", " + cotizacion2 + ", " + "" + importe + ", 0) " + "\r\n";
					}
				}
				catch (Exception ex)
				{
					// The error is shown here and then rethrown, so the outer catch still rolls
					// back.
					Interaction.MsgBox(ex.ToString());
					throw;
				}
				finally
				{
					dr.Close();
				}
				if (sql != "")
				{
					cmd.CommandText = sql;
					cmd.ExecuteNonQuery();
				}
				// Commits the header, the declared balances and the carry-over rows together.
				myTrans.Commit();
				functionReturnValue = true;
			}
			catch (Exception ex)
			{
				try
				{
					// Rolls back by the transaction's name.
					myTrans.Rollback("CierreCaja");
				}
				catch (Exception ex2)
				{
					// If the rollback fails while the transaction still reports a connection, the
					// method returns false without a message box. Otherwise it goes on to show
					// ex.Message.
					if (myTrans.Connection != null)
					{
						functionReturnValue = false;
						return functionReturnValue;
					}
				}
				Interaction.MsgBox(ex.Message);
				functionReturnValue = false;
			}
			finally
			{
				// Runs on every path, including the early return above, and hands the connection
				// back to ser.
				ser.Cerrar(ref cnn);
			}

			return functionReturnValue;
		}
		/// <summary>
		/// Returns true when the register has a closing for the company and the test "fechaCierre
		/// forma latest FECCIERRE" holds. For example, forma "&lt;=" asks whether the date is on or
		/// before the last closing. An invalid forma throws inside the try, so it also ends as a
		/// message box and false.
		/// </summary>
		public bool VerificarCierre(long numCaja, long codEmpresa, string fechaCierre, string forma)
		{
			System.Data.SqlClient.SqlDataReader dr = null;
			bool functionReturnValue = false;
			System.Data.SqlClient.SqlCommand cmd = new System.Data.SqlClient.SqlCommand();
			sql = "";
			cmd.Parameters.AddWithValue("@FECHACIERRE", (object)fechaCierre ?? DBNull.Value);
			try
			{
				sql = "SELECT C.NUMCIERRE " + "FROM CAJACIERRE C " + "WHERE C.NUMCAJA = " + numCaja + " " + "AND C.CODEMPRESA = " + codEmpresa + " " + "AND ( CAST(@FECHACIERRE AS DATETIME) " + OperadorComparacion(forma) + " (SELECT MAX(CC.FECCIERRE) FROM CAJACIERRE CC " + " WHERE CC.NUMCAJA = " + numCaja + " AND CC.CODEMPRESA = " + codEmpresa + " )) ";
				cnn = new System.Data.SqlClient.SqlConnection();
				cnn = ser.Abrir();
				cmd.Connection = cnn;
				cmd.CommandText = sql;
				dr = cmd.ExecuteReader();
				// Only whether a row exists matters; no NUMCIERRE value is read.
				if (dr.HasRows)
				{
					functionReturnValue = true;
					return functionReturnValue;
				}
				else
				{
					functionReturnValue = false;
					return functionReturnValue;
				}
			}
			catch (Exception ex)
			{
				Interaction.MsgBox(ex.ToString());
				functionReturnValue = false;
			}
			finally
			{
				if (dr != null)
					dr.Close();
				// Also runs after the returns in the try block, so the reader and the connection
				// are closed on every path.
				ser.Cerrar(ref cnn);
			}

			return functionReturnValue;
		}
		/// <summary>
		/// Passes forma only when it is one of the listed T-SQL comparison operators, because the
		/// result is spliced into the query text. Surrounding spaces are trimmed, and null becomes
		/// empty, which reaches default and throws.
		/// </summary>
		private static string OperadorComparacion(string forma)
		{
			string operador = forma == null ? "" : forma.Trim();
			switch (operador)
			{
				case "=":
				case "<":
				case ">":
				case "<=":
				case ">=":
				case "<>":
				case "!=":
				case "!<":
				case "!>":
					return operador;
				default:
					throw new ArgumentException("Operador de comparación no válido.", "forma");
			}
		}
		/// <summary>
		/// Returns true when a closing exists whose FECCIERRE equals fechaCierre cast to DATETIME.
		/// The equality includes the time part, so a stored value with a nonzero time never matches
		/// a date-only string.
		/// </summary>
		public bool VerificarCierreFecha(long numCaja, long codEmpresa, string fechaCierre, string forma)
		{
			System.Data.SqlClient.SqlDataReader dr = null;
			bool functionReturnValue = false;
			System.Data.SqlClient.SqlCommand cmd = new System.Data.SqlClient.SqlCommand();
			sql = "";
			sql = "SELECT C.NUMCIERRE " + "FROM CAJACIERRE C " + "WHERE C.NUMCAJA = " + numCaja + " " + "AND C.CODEMPRESA = " + codEmpresa + " " + "AND C.FECCIERRE = CAST(@FECHACIERRE AS DATETIME) ";
			cmd.Parameters.AddWithValue("@FECHACIERRE", (object)fechaCierre ?? DBNull.Value);
			try
			{
				cnn = new System.Data.SqlClient.SqlConnection();
				cnn = ser.Abrir();
				cmd.Connection = cnn;
				cmd.CommandText = sql;
				dr = cmd.ExecuteReader();
				if (dr.HasRows)
				{
					functionReturnValue = true;
					return functionReturnValue;
				}
				else
				{
					functionReturnValue = false;
					return functionReturnValue;
				}
			}
			catch (Exception ex)
			{
				Interaction.MsgBox(ex.ToString());
				functionReturnValue = false;
			}
			finally
			{
				if (dr != null)
					dr.Close();
				ser.Cerrar(ref cnn);
			}

			return functionReturnValue;
		}
		/// <summary>
		/// Builds the same query, parameter and result handling as VerificarCierreFecha.
		/// </summary>
		public bool VerificarCierreFecha1(long numCaja, long codEmpresa, string fechaCierre, string forma)
		{
			System.Data.SqlClient.SqlDataReader dr = null;
			bool functionReturnValue = false;
			System.Data.SqlClient.SqlCommand cmd = new System.Data.SqlClient.SqlCommand();
			sql = "";
			sql = "SELECT C.NUMCIERRE " + "FROM CAJACIERRE C " + "WHERE C.NUMCAJA = " + numCaja + " " + "AND C.CODEMPRESA = " + codEmpresa + " " + "AND C.FECCIERRE = CAST(@FECHACIERRE AS DATETIME) ";
			cmd.Parameters.AddWithValue("@FECHACIERRE", (object)fechaCierre ?? DBNull.Value);
			try
			{
				cnn = new System.Data.SqlClient.SqlConnection();
				cnn = ser.Abrir();
				cmd.Connection = cnn;
				cmd.CommandText = sql;
				dr = cmd.ExecuteReader();
				if (dr.HasRows)
				{
					functionReturnValue = true;
					return functionReturnValue;
				}
				else
				{
					functionReturnValue = false;
					return functionReturnValue;
				}
			}
			catch (Exception ex)
			{
				Interaction.MsgBox(ex.ToString());
				functionReturnValue = false;
			}
			finally
			{
				if (dr != null)
					dr.Close();
				ser.Cerrar(ref cnn);
			}

			return functionReturnValue;
		}
		/// <summary>
		/// The reader is returned still open on its connection; closing the reader also closes the
		/// connection. On error it returns null.
		/// </summary>
		public System.Data.SqlClient.SqlDataReader RecorrerCotizacion(int codigo_empresa)
		{
			System.Data.SqlClient.SqlDataReader functionReturnValue = null;
			System.Data.SqlClient.SqlDataReader dr = null;
			System.Data.SqlClient.SqlCommand cmd = new System.Data.SqlClient.SqlCommand();
			sql = "";
			// Returns one row per currency of the company, carrying its rates from that currency's
			// most recent FECHAMOVIMIENTO. Missing rates read as 0, and the date comes back as
			// dd/mm/yyyy text (style 103).
			sql = "SELECT RTRIM(M.DESMONEDA) AS DESMONEDA, ISNULL(C.FACTORCOBRO, 0) AS FACTORCOBRO, " + "ISNULL(C.FACTORVENTA, " + "0) AS FACTORVENTA, ISNULL(CONVERT(VARCHAR(10), C.FECHAMOVIMIENTO, 103), '') AS FECHA FROM MONEDA M, COTIZACION C " + "WHERE(M.CODMONEDA = C.CODMONEDA) AND M.CODEMPRESA = " + codigo_empresa + " " + "AND C.FECHAMOVIMIENTO = (SELECT MAX(CO.FECHAMOVIMIENTO) FROM COTIZACION CO WHERE CO.CODMONEDA = M.CODMONEDA)";
			try
			{
				cnn = new System.Data.SqlClient.SqlConnection();
				cnn = ser.Abrir();
				cmd.Connection = cnn;
				cmd.CommandText = sql;
				// The open reader owns the connection from here on, so the success path must not
				// call Cerrar.
				dr = cmd.ExecuteReader(System.Data.CommandBehavior.CloseConnection);
				functionReturnValue = dr;
				return functionReturnValue;
			}
			catch (Exception ex)
			{
				Interaction.MsgBox(ex.ToString());
				// Only the failure path closes the connection, because no reader owns it then.
				ser.Cerrar(ref cnn);
			}
			finally
			{

			}

			return functionReturnValue;
		}
	}
}
