// Stand-in for the CoreLab MySQL provider, which no registry serves: only the members that
// cls_Variables and cls_QueriesShop call, each handing on to the MySqlConnector package.
using System;
using System.Data;
using System.Text.RegularExpressions;

namespace CoreLab.MySql
{
	/// <summary>
	/// Unlike the provider's connection, an ADO.NET connection that can also be closed and
	/// disposed, this stub offers only ConnectionString, State and Open and is not IDisposable.
	/// </summary>
	public class MySqlConnection
	{
		internal readonly MySqlConnector.MySqlConnection Inner = new MySqlConnector.MySqlConnection();

		public string ConnectionString {
			get { return Inner.ConnectionString; }
			set { Inner.ConnectionString = value; }
		}

		public ConnectionState State {
			get { return Inner.State; }
		}

		public void Open()
		{
			Inner.Open();
		}
	}

	public class MySqlParameter
	{
		internal readonly MySqlConnector.MySqlParameter Inner;

		public MySqlParameter(string parameterName, object value)
		{
			Inner = new MySqlConnector.MySqlParameter(parameterName, value);
		}
	}

	public class MySqlParameterCollection
	{
		private readonly MySqlConnector.MySqlParameterCollection inner;

		internal MySqlParameterCollection(MySqlConnector.MySqlParameterCollection inner)
		{
			this.inner = inner;
		}

		public MySqlParameter Add(MySqlParameter parameter)
		{
			inner.Add(parameter.Inner);
			return parameter;
		}
	}

	public class MySqlCommand : IDisposable
	{
		internal readonly MySqlConnector.MySqlCommand Inner;

		public MySqlCommand(string commandText, MySqlConnection connection)
		{
			// CoreLab marks parameters as :name, MySqlConnector as @name
			Inner = new MySqlConnector.MySqlCommand(Regex.Replace(commandText, @"(?<![\w:]):(?=[A-Za-z_])", "@"), connection.Inner);
			Parameters = new MySqlParameterCollection(Inner.Parameters);
		}

		public MySqlParameterCollection Parameters { get; private set; }

		public object ExecuteScalar()
		{
			return Inner.ExecuteScalar();
		}

		public int ExecuteNonQuery()
		{
			return Inner.ExecuteNonQuery();
		}

		public MySqlDataReader ExecuteReader()
		{
			return new MySqlDataReader(Inner.ExecuteReader());
		}

		public void Dispose()
		{
			Inner.Dispose();
		}
	}

	public class MySqlDataReader
	{
		private readonly MySqlConnector.MySqlDataReader inner;

		internal MySqlDataReader(MySqlConnector.MySqlDataReader inner)
		{
			this.inner = inner;
		}

		public bool Read()
		{
			return inner.Read();
		}

		public string GetString(int ordinal)
		{
			return inner.GetString(ordinal);
		}

		public void Close()
		{
			inner.Close();
		}
	}

	public class MySqlDataAdapter : IDisposable
	{
		private readonly MySqlConnector.MySqlDataAdapter inner;

		public MySqlDataAdapter(string selectCommandText, MySqlConnection connection)
		{
			SelectCommand = new MySqlCommand(selectCommandText, connection);
			inner = new MySqlConnector.MySqlDataAdapter(SelectCommand.Inner);
		}

		public MySqlCommand SelectCommand { get; private set; }

		public int Fill(DataTable dataTable)
		{
			return inner.Fill(dataTable);
		}

		public void Dispose()
		{
			inner.Dispose();
			SelectCommand.Dispose();
		}
	}
}
