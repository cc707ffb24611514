/*
 * Writes a byte blob under a new GUID straight through MySqlConnector, then reads it back through
 * cls_QueriesShop, whose queries run through the CoreLab stub. The stored bytes must come back
 * unchanged, and a GUID with no row must give null.
 */
using System;
using System.Configuration;
using Xunit;

namespace xWebConfigGenerator.Tests
{
	// Against the MariaDB that the README's test command starts, with xWebConfigGenerator/schema.sql loaded.
	public class ShopTests
	{
		[Fact]
		public void NinjaConfigGetKeyReturnsTheStoredBytesOrNull()
		{
			// A fresh GUID keeps reruns against the same database from clashing with earlier rows.
			string guid = Guid.NewGuid().ToString();
			// Including 0 and 255 checks that the lowest and highest byte values survive the round
			// trip.
			byte[] stored = { 0, 1, 58, 255 };
			using (MySqlConnector.MySqlConnection connection = new MySqlConnector.MySqlConnection(ConfigurationManager.AppSettings["DB_CONN_OBNOREL_SHOP"])) {
				connection.Open();
				MySqlConnector.MySqlCommand insert = new MySqlConnector.MySqlCommand("INSERT INTO shop_ninja_config (GUID, NinjaConfigAPR) VALUES (@guid, @data)", connection);
				insert.Parameters.AddWithValue("@guid", guid);
				insert.Parameters.AddWithValue("@data", stored);
				insert.ExecuteNonQuery();
			}
			cls_Variables variables = new cls_Variables();
			cls_QueriesShop queries = new cls_QueriesShop(ref variables);

			Assert.Equal(stored, queries.NinjaConfig_GetKey(guid));
			Assert.Null(queries.NinjaConfig_GetKey(Guid.NewGuid().ToString()));
		}
	}
}
