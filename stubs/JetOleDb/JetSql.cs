// Part of the Jet OLE DB stand-in: rewrites the Jet SQL the program sends into SQLite's dialect.
// String literals ('...') and [bracketed] names are left as they are.
// DML: #date# literals, @@IDENTITY, bare yes/no, SELECT TOP n, DELETE * FROM, DELETE FROM t alias,
// UPDATE t SET t.col, "+" joining a string literal, and in the formula queries "^" (power) and "/"
// (always a real division on Jet).
// DDL: Jet column types (AUTOINCREMENT, YESNO, SINGLE, MEMO, TEXT(n), ...), several columns in one
// ADD, ALTER COLUMN (SQLite keeps no widths: only checks the column is there), DROP INDEX i ON t.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;
using System.Text.RegularExpressions;

namespace JetOleDb
{
	internal static class JetSql
	{
		#region Fields
		private const RegexOptions Options = RegexOptions.IgnoreCase | RegexOptions.Singleline;
		private const string DateFormat = "yyyy-MM-dd HH:mm:ss";
		private static readonly string[] IsoDates = { "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd H:mm:ss", "yyyy-MM-dd HH:mm", "yyyy-MM-dd", "yyyy-MM-ddTHH:mm:ss", "yyyy-MM-dd HH:mm:ss.FFFFFFF" };
		#endregion

		/// <summary>The SQLite text for one Jet statement.</summary>
		public static string Translate(string sql)
		{
			string text = (sql ?? "").Trim();
			Match m;
			if (Regex.IsMatch(text, @"^CREATE\s+TABLE\b", Options))
				return CreateTable(text);
			m = Regex.Match(text, @"^ALTER\s+TABLE\s+(\S+)\s+ALTER\s+COLUMN\s+(\S+)", Options);
			if (m.Success)
				return "SELECT " + m.Groups[2].Value + " FROM " + m.Groups[1].Value + " WHERE 0";
			m = Regex.Match(text, @"^ALTER\s+TABLE\s+(\S+)\s+DROP\s+(?:COLUMN\s+)?([^\s;]+)[\s;]*$", Options);
			if (m.Success)
				return "ALTER TABLE " + m.Groups[1].Value + " DROP COLUMN " + m.Groups[2].Value;
			m = Regex.Match(text, @"^ALTER\s+TABLE\s+(\S+)\s+ADD\s+(?:COLUMN\s+)?(.*?)[\s;]*$", Options);
			if (m.Success)
			{
				List<string> adds = new List<string>();
				foreach (string column in SplitTopLevel(m.Groups[2].Value))
					adds.Add("ALTER TABLE " + m.Groups[1].Value + " ADD COLUMN " + Column(column, true));
				return string.Join(";\n", adds.ToArray());
			}
			m = Regex.Match(text, @"^DROP\s+INDEX\s+(\S+)\s+ON\s+[^\s;]+[\s;]*$", Options);
			if (m.Success)
				return "DROP INDEX " + m.Groups[1].Value;
			return Statement(text);
		}

		#region DDL
		private static string CreateTable(string text)
		{
			Match m = Regex.Match(text, @"^CREATE\s+TABLE\s+(\[[^\]]+\]|[^\s(]+)\s*\((.*)\)[\s;]*$", Options);
			if (!m.Success)
				return text;
			List<string> items = SplitTopLevel(m.Groups[2].Value);
			List<string> autoNumbers = new List<string>();
			foreach (string item in items)
			{
				Match auto = Regex.Match(item.Trim(), @"^(\S+)\s+(AUTOINCREMENT|COUNTER)\b", Options);
				if (auto.Success)
					autoNumbers.Add(auto.Groups[1].Value.ToLowerInvariant());
			}
			List<string> result = new List<string>();
			foreach (string item in items)
			{
				string trimmed = item.Trim();
				Match key = Regex.Match(trimmed, @"^(?:CONSTRAINT\s+\S+\s+)?PRIMARY\s+KEY\s*\(\s*([^,)\s]+)\s*\)$", Options);
				if (key.Success && autoNumbers.Contains(key.Groups[1].Value.ToLowerInvariant()))
					continue;
				if (Regex.IsMatch(trimmed, @"^(CONSTRAINT|PRIMARY|UNIQUE|FOREIGN|CHECK)\b", Options))
					result.Add(trimmed);
				else
					result.Add(Column(trimmed, false));
			}
			return "CREATE TABLE " + m.Groups[1].Value + " (" + string.Join(", ", result.ToArray()) + ")";
		}

		/// <summary>One column definition with the Jet type replaced by the SQLite type that reads back as OleDb does.</summary>
		private static string Column(string definition, bool adding)
		{
			Match m = Regex.Match(definition.Trim(), @"^(\[[^\]]+\]|\S+)\s+(\w+)\s*(\([^)]*\))?(.*)$", Options);
			if (!m.Success)
				return definition;
			string name = m.Groups[1].Value;
			string size = m.Groups[3].Value;
			string rest = m.Groups[4].Value.Trim();
			string type;
			bool text = false;
			switch (m.Groups[2].Value.ToUpperInvariant())
			{
				case "AUTOINCREMENT":
				case "COUNTER":
					return name + " INTEGER PRIMARY KEY AUTOINCREMENT";
				case "YESNO":
				case "BIT":
				case "LOGICAL":
				case "BOOLEAN":
					// Jet Yes/No never holds Null; new and existing rows read No.
					return name + " BOOLEAN NOT NULL DEFAULT 0";
				case "SINGLE":
				case "REAL":
				case "FLOAT4":
					type = "REAL";
					break;
				case "DOUBLE":
				case "FLOAT":
				case "FLOAT8":
					type = "DOUBLE";
					break;
				case "INTEGER":
				case "INT":
				case "LONG":
				case "INTEGER4":
					type = "INT";
					break;
				case "SMALLINT":
				case "SHORT":
				case "INTEGER2":
					type = "SMALLINT";
					break;
				case "DATETIME":
				case "DATE":
				case "TIME":
				case "TIMESTAMP":
					type = "DATETIME";
					break;
				case "MEMO":
				case "LONGTEXT":
				case "NOTE":
					type = "TEXT COLLATE NOCASE";
					text = true;
					break;
				case "TEXT":
				case "VARCHAR":
				case "CHAR":
				case "CHARACTER":
				case "STRING":
					type = size.Length > 0 ? "VARCHAR" + size + " COLLATE NOCASE" : "TEXT COLLATE NOCASE";
					text = true;
					break;
				default:
					type = m.Groups[2].Value + size;
					break;
			}
			// SQLite cannot add a NOT NULL column without a default to a table that has rows.
			if (adding && Regex.IsMatch(rest, @"\bNOT\s+NULL\b", Options) && !Regex.IsMatch(rest, @"\bDEFAULT\b", Options))
				rest += text ? " DEFAULT ''" : " DEFAULT 0";
			return (name + " " + type + " " + rest).Trim();
		}

		/// <summary>Splits at the commas that are not inside parentheses.</summary>
		private static List<string> SplitTopLevel(string text)
		{
			List<string> parts = new List<string>();
			int depth = 0;
			int start = 0;
			for (int i = 0; i < text.Length; i++)
			{
				if (text[i] == '(')
					depth++;
				else if (text[i] == ')')
					depth--;
				else if (text[i] == ',' && depth == 0)
				{
					parts.Add(text.Substring(start, i - start));
					start = i + 1;
				}
			}
			parts.Add(text.Substring(start));
			return parts;
		}
		#endregion

		#region DML
		private static string Statement(string text)
		{
			// Hide string literals (\u0001n\u0002) and [names] (\u0003n\u0004) from the rewrites below.
			List<string> hidden = new List<string>();
			StringBuilder masked = new StringBuilder();
			for (int i = 0; i < text.Length; i++)
			{
				char c = text[i];
				if (c == '\'')
				{
					int end = i + 1;
					while (end < text.Length && (text[end] != '\'' || (end + 1 < text.Length && text[end + 1] == '\'')))
						end += text[end] == '\'' ? 2 : 1;
					end = Math.Min(end, text.Length - 1);
					masked.Append(Hide(hidden, text.Substring(i, end - i + 1), '\u0001', '\u0002'));
					i = end;
					continue;
				}
				if (c == '[')
				{
					int end = text.IndexOf(']', i);
					if (end > i)
					{
						masked.Append(Hide(hidden, text.Substring(i, end - i + 1), '\u0003', '\u0004'));
						i = end;
						continue;
					}
				}
				if (c == '#')
				{
					int end = text.IndexOf('#', i + 1);
					DateTime date;
					if (end > i && TryDate(text.Substring(i + 1, end - i - 1), out date))
					{
						masked.Append(Hide(hidden, "'" + date.ToString(DateFormat, CultureInfo.InvariantCulture) + "'", '\u0001', '\u0002'));
						i = end;
						continue;
					}
				}
				masked.Append(c);
			}

			string s = masked.ToString();
			s = Regex.Replace(s, @"@@IDENTITY", "last_insert_rowid()", Options);
			s = Regex.Replace(s, @"\bYES\b", "1", Options);
			s = Regex.Replace(s, @"\bNO\b", "0", Options);
			// Jet's "+" joins strings; SQLite's adds numbers.
			s = Regex.Replace(s, "\u0002\\s*\\+", "\u0002 ||");
			s = Regex.Replace(s, "\\+\\s*\u0001", "|| \u0001");

			s = Power(s);
			s = s.Replace("/", "*1.0/");

			Match top = Regex.Match(s, @"^(SELECT\s+(?:DISTINCT\s+)?)TOP\s+(\d+)\s+", Options);
			if (top.Success)
				s = top.Groups[1].Value + s.Substring(top.Length).TrimEnd(' ', '\t', '\r', '\n', ';') + " LIMIT " + top.Groups[2].Value;
			s = Regex.Replace(s, @"^DELETE\s+(?:\w+\.)?\*\s+FROM\b", "DELETE FROM", Options);
			s = Regex.Replace(s, @"^(DELETE\s+FROM\s+\w+)\s+(?!WHERE\b)(\w+)(?=\s+WHERE\b)", "$1 AS $2", Options);
			Match update = Regex.Match(s, @"^UPDATE\s+(\w+)\s+SET\b", Options);
			if (update.Success)
			{
				Match where = Regex.Match(s.Substring(update.Length), @"\bWHERE\b", Options);
				int setEnd = where.Success ? update.Length + where.Index : s.Length;
				string set = Regex.Replace(s.Substring(update.Length, setEnd - update.Length), @"\b" + update.Groups[1].Value + @"\.(?=\w+\s*=)", "", Options);
				s = s.Substring(0, update.Length) + set + s.Substring(setEnd);
			}

			return Regex.Replace(s, "[\u0001\u0003](\\d+)[\u0002\u0004]", delegate(Match h) { return hidden[int.Parse(h.Groups[1].Value)]; });
		}

		/// <summary>
		/// Jet's a ^ b as pow(a, b). The leftmost "^" goes first, as Jet's "^" is left-associative and
		/// binds tighter than the other operators, unary minus included.
		/// </summary>
		private static string Power(string s)
		{
			int caret;
			while ((caret = s.IndexOf('^')) >= 0)
			{
				int start = OperandStart(s, caret);
				int end = OperandEnd(s, caret + 1);
				if (start < 0 || end < 0)
					break;
				s = s.Substring(0, start) + "pow(" + s.Substring(start, caret - start).Trim() + ", " + s.Substring(caret + 1, end - caret - 1).Trim() + ")" + s.Substring(end);
			}
			return s;
		}

		private static int OperandStart(string s, int before)
		{
			int i = before - 1;
			while (i >= 0 && char.IsWhiteSpace(s[i]))
				i--;
			if (i >= 0 && s[i] == ')')
			{
				for (int depth = 0; i >= 0; i--)
				{
					if (s[i] == ')')
						depth++;
					else if (s[i] == '(' && --depth == 0)
						break;
				}
				while (i > 0 && IsOperandChar(s[i - 1]))
					i--;
				return i;
			}
			int end = i;
			while (i >= 0 && IsOperandChar(s[i]))
				i--;
			return i == end ? -1 : i + 1;
		}

		private static int OperandEnd(string s, int after)
		{
			int i = after;
			while (i < s.Length && char.IsWhiteSpace(s[i]))
				i++;
			if (i < s.Length && (s[i] == '-' || s[i] == '+'))
				i++;
			int start = i;
			while (i < s.Length && IsOperandChar(s[i]))
				i++;
			if (i < s.Length && s[i] == '(')
			{
				for (int depth = 0; i < s.Length; i++)
				{
					if (s[i] == '(')
						depth++;
					else if (s[i] == ')' && --depth == 0)
						return i + 1;
				}
				return -1;
			}
			return i == start ? -1 : i;
		}

		/// <summary>A character of a name, a number or a hidden literal.</summary>
		private static bool IsOperandChar(char c)
		{
			return char.IsLetterOrDigit(c) || c == '_' || c == '.' || (c >= '\u0001' && c <= '\u0004');
		}

		private static string Hide(List<string> hidden, string text, char open, char close)
		{
			hidden.Add(text);
			return open + (hidden.Count - 1).ToString(CultureInfo.InvariantCulture) + close;
		}

		/// <summary>
		/// A Jet date literal: ISO, else month/day/year as Jet reads it first, else the current
		/// culture's form (what VB's CStr(Now) and C#'s DateTime.ToString() write).
		/// </summary>
		private static bool TryDate(string text, out DateTime date)
		{
			text = text.Trim();
			return DateTime.TryParseExact(text, IsoDates, CultureInfo.InvariantCulture, DateTimeStyles.None, out date)
				|| DateTime.TryParse(text, CultureInfo.GetCultureInfo("en-US"), DateTimeStyles.None, out date)
				|| DateTime.TryParse(text, CultureInfo.CurrentCulture, DateTimeStyles.None, out date);
		}
		#endregion
	}
}
