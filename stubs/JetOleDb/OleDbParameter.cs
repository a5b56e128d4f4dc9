// Stand-in for System.Data.OleDb.OleDbParameter and OleDbParameterCollection: a name and a value,
// kept in the order they are added (Jet binds "?" placeholders by position).
using System.Collections.Generic;

namespace JetOleDb
{
	public class OleDbParameter
	{
		public OleDbParameter(string name, object value)
		{
			this.ParameterName = name;
			this.Value = value;
		}

		public string ParameterName { get; set; }

		public object Value { get; set; }
	}

	public class OleDbParameterCollection : List<OleDbParameter>
	{
		public OleDbParameter AddWithValue(string parameterName, object value)
		{
			OleDbParameter parameter = new OleDbParameter(parameterName, value);
			this.Add(parameter);
			return parameter;
		}
	}
}
