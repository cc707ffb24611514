/*
 * Provides MySQL access. cls_Variables owns one connection built from an appSettings connection
 * string and opens it whenever it is read while closed or broken. cls_QueriesShop runs every query
 * through that shared connection: the private helpers return a table, a scalar, an affected-row
 * flag or a list of first-column strings, and NinjaConfig_GetKey fetches one binary column by
 * GUID. The connection is left open after each query.
 */
using System;
using System.Collections;
using System.Data;
using CoreLab.MySql;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using Microsoft.VisualBasic;

namespace xWebConfigGenerator
{
	public class cls_Variables
	{
		private MySqlConnection pConnectionShop;
		/// <summary>
		/// Callers never open the connection themselves; reading this property reopens it when its
		/// state is Closed or Broken.
		/// </summary>
		public MySqlConnection ConnectionShop {
			get {
				ConnectionState connState = pConnectionShop.State;
				if (connState == ConnectionState.Broken | connState == ConnectionState.Closed) pConnectionShop.Open();
				return pConnectionShop;
			}
		}

		public cls_Variables()
		{
			pConnectionShop = new MySqlConnection();
			pConnectionShop.ConnectionString = System.Configuration.ConfigurationSettings.AppSettings["DB_CONN_OBNOREL_SHOP"];
		}
	}

	public class cls_QueriesShop
	{
		private cls_Variables Vars;
		private cls_Helpers Helpers;

		/// <summary>
		/// Keeps the caller's cls_Variables instance, so every query object built from it shares
		/// one connection.
		/// </summary>
		public cls_QueriesShop(ref cls_Variables Variables)
		{
			Helpers = new cls_Helpers();
			Vars = Variables;
		}

		private DataTable SQL_DataTable(string sqlQ)
		{
			MySqlDataAdapter dadapter = new MySqlDataAdapter(sqlQ, Vars.ConnectionShop);
			DataTable dtable = new DataTable();

			dadapter.Fill(dtable);
			dadapter.Dispose();

			return dtable;
		}

		private object SQL_Scalar(string sqlQ)
		{
			object obj;
			MySqlCommand scmd = new MySqlCommand(sqlQ, Vars.ConnectionShop);

			obj = scmd.ExecuteScalar();
			scmd.Dispose();

			return obj;
		}

		/// <summary>
		/// True when the command reports a non-zero affected-row count.
		/// </summary>
		private bool SQL_ExecuteCommand(string sqlQ)
		{
			MySqlCommand mycmd = new MySqlCommand(sqlQ, Vars.ConnectionShop);

			if (mycmd.ExecuteNonQuery() != 0) {
				mycmd.Dispose();
				return true;
			} else {
				mycmd.Dispose();
				return false;
			}
		}

		private ArrayList SQL_ExecuteReader(string sqlQ)
		{
			ArrayList _Return;
			MySqlCommand mycmd = new MySqlCommand(sqlQ, Vars.ConnectionShop);
			MySqlDataReader mydr;

			_Return = new ArrayList();

			mydr = mycmd.ExecuteReader();

			while (mydr.Read()) {
				// Only the first column of each row is read, as a string.
				_Return.Add(mydr.GetString(0));
			}

			mydr.Close();
			mycmd.Dispose();

			return _Return;
		}

		private double SQL_NullTOZero(object input)
		{
			if (input == System.DBNull.Value) {
				return 0;
			} else {
				return Convert.ToDouble(input);
			}
		}

		/// <summary>
		/// The GUID is bound as a parameter rather than concatenated into the query text. The
		/// method returns null when no row matches or when the first column is not a byte array.
		/// </summary>
		public byte[] NinjaConfig_GetKey(string KeyGUID)
		{
			MySqlDataAdapter dadapter;
			DataTable dtable;
			byte[] item = null;

			string sqlQ = "SELECT NinjaConfigAPR FROM shop_ninja_config WHERE GUID=:KeyGUID;";
			dadapter = new MySqlDataAdapter(sqlQ, Vars.ConnectionShop);
			dadapter.SelectCommand.Parameters.Add(new MySqlParameter("KeyGUID", KeyGUID));
			dtable = new DataTable();
			dadapter.Fill(dtable);

			if (dtable.Rows.Count > 0 && dtable.Rows[0].ItemArray.Length > 0) {
				if (dtable.Rows[0].ItemArray[0] is byte[]) {
					item = (byte[])dtable.Rows[0]["NinjaConfigAPR"];
				}
			}

			return item;
		}

	}
}
