/*
 * Static text helpers for code lists and fixed-width strings. ExistsInList and
 * BuildWhereForListAndRange read the same comma-separated syntax, where a hyphenated item is an
 * inclusive range and any other item is a single value. ExistsInList tests one value in memory,
 * while BuildWhereForListAndRange renders the list as an SQL WHERE fragment. The Replace overloads
 * overwrite a fixed-width slice and return the text that did not fit.
 */
using System;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;

namespace AbstractPlus.Neoadjuvant
{
	public class StringFunctions
	{
		/// <summary>
		/// Returns true only when Int32.Parse succeeds, so decimals, values outside the Int32 range
		/// and null all return false.
		/// </summary>
		public static bool IsNumeric(string test)
		{
			try
			{
				Int32.Parse(test);
				return true;
			}
			catch (Exception)
			{
				return false;
			}
		}

		/// <summary>
		/// Ranges become &gt;= and &lt;= pairs joined by OR, and single values go into one IN list,
		/// with single quotes doubled in text mode. Example: field Site with C400-C403,C809 gives
		/// ((Site&gt;='C400' AND Site&lt;='C403')) OR Site IN ('C809'). Range bounds are not
		/// trimmed, but list items are.
		/// </summary>
		public string BuildWhereForListAndRange(string DtaFieldName, string RangeExpression, bool IsNumeric)
		{
			string WhereClause = String.Empty;
			string[] parts = RangeExpression.Split(',');
			string listString = "";
			string rangeExpression = "";
			string finalString = "";

			try
			{
				foreach (string part in parts)
				{
					if (part.Contains("-"))
					{
						if (rangeExpression == "")
						{
							if (!IsNumeric)
							{
								rangeExpression = "(" + DtaFieldName + ">='" + part.Split('-')[0].Replace("'", "''") + "' AND " + DtaFieldName + "<='" + part.Split('-')[1].Replace("'", "''") + "')";
							}
							else
							{
								// Numeric mode inserts the bounds unquoted, exactly as they appear
								// in the expression, once they are confirmed to be numbers.
								rangeExpression = "(" + DtaFieldName + ">=" + NumericValue(part.Split('-')[0]) + " AND " + DtaFieldName + "<=" + NumericValue(part.Split('-')[1]) + ")";
							}
						}
						else
						{
							if (!IsNumeric)
							{
								rangeExpression = rangeExpression + " OR (" + DtaFieldName + ">='" + part.Split('-')[0].Replace("'", "''") + "' AND " + DtaFieldName + "<='" + part.Split('-')[1].Replace("'", "''") + "')";
							}
							else
							{
								rangeExpression = rangeExpression + " OR (" + DtaFieldName + ">=" + NumericValue(part.Split('-')[0]) + " AND " + DtaFieldName + "<=" + NumericValue(part.Split('-')[1]) + ")";
							}
						}
					}
					else
					{
						if (listString == "")
						{
							if (!IsNumeric)
							{
								listString = ("'" + part.Trim().Replace("'", "''") + "'");
							}
							else
							{
								listString = NumericValue(part.Trim());
							}
						}
						else
						{
							if (!IsNumeric)
							{
								listString = listString + ",'" + part.Trim().Replace("'", "''") + "'";
							}
							else
							{
								listString = listString + "," + NumericValue(part.Trim());
							}
						}
					}

					// Rebuilt on every pass from the pieces gathered so far, so only the value
					// after the last part is returned.
					if (rangeExpression == "" && listString != "")
					{
						finalString = DtaFieldName + " IN (" + listString + ")";
					}
					else if (rangeExpression != "" && listString == "")
					{
						finalString = "(" + rangeExpression + ")";
					}
					else
					{
						finalString = "(" + rangeExpression + ") OR " + DtaFieldName + " IN (" + listString + ")";
					}
				}
			}
			catch (Exception exception)
			{
				// Any failure, including an ArgumentException from NumericValue, is rethrown as a
				// plain Exception that keeps only the original message.
				throw new Exception("Error in BuildWhereForListAndRange: " + exception.Message);
			}

			return finalString;
		}

		/// <summary>
		/// Returns true when any item matches, and the loop always runs to the end. Ranges compare
		/// inclusively with String.CompareTo, while single values compare case-insensitively
		/// against the trimmed item. The checkvalue itself is never trimmed and must not be null.
		/// Example: C402 checked against C400-C403 is &gt;= C400 and &lt;= C403, so the result is
		/// true.
		/// </summary>
		public static Boolean ExistsInList(String checkvalue, String List)
		{
			List = List.Replace("\r", "").Replace("\n", "");
			String[] items, firstlast;
			int x = 0;
			bool rtnvalue = false;

			items = List.Split(',');
			for (x = 0; x <= items.Length - 1; x++)
			{
				// The test is IndexOf > 0, so an item that starts with a hyphen is treated as a
				// single value, not a range.
				if (items[x].IndexOf("-") > 0) //this is a range
				{
					firstlast = items[x].Split('-');
					if (checkvalue.CompareTo(firstlast[0].Trim()) >= 0 && checkvalue.CompareTo(firstlast[1].Trim()) <= 0)
					{
						rtnvalue = (rtnvalue == true ? true : true);
					}
					else
					{
						rtnvalue = (rtnvalue == true ? true : rtnvalue);
					}
				}
				else //is a value
				{
					if (checkvalue.ToUpper() == items[x].Trim().ToUpper())
					{
						rtnvalue = (rtnvalue == true ? true : true);
					}
					else
					{
						rtnvalue = (rtnvalue == true ? true : rtnvalue);
					}
				}
			}
			return rtnvalue;
		}

		public static String GetDigits(String Value)
		{
			return new string(Value.Where(c => Char.IsDigit(c)).ToArray());
		}

		/// <summary>
		/// Returns the last n characters: Right("C809", 3) is "809", and the result is empty when n
		/// exceeds the length.
		/// </summary>
		public static String Right(String Input, int n)
		{
			String rtnstring = string.Empty;

			if (n <= Input.Length)
			{ rtnstring = Input.Substring(Input.Length - n); }

			return rtnstring;
		}

		/// <summary>
		/// Overwrites exactly length characters at start, padding ReplaceString with spaces or
		/// cutting it to fit, and returns the cut-off tail. Example: with source ABCDEF, start 1
		/// and length 3, XY gives AXY EF and returns empty, while WXYZ gives AWXYEF and returns Z.
		/// </summary>
		public static string Replace(ref String SourceString, int start, int length, String ReplaceString)
		{
			string remainder = string.Empty;

			//sets the size of the replace
			if (ReplaceString.Length < length) { ReplaceString = ReplaceString.PadRight(length); }
			if (ReplaceString.Length > length)
			{
				remainder = ReplaceString.Substring(length);
				ReplaceString = ReplaceString.Substring(0, length);
			}

			//does the actual replace
			StringBuilder sb = new StringBuilder(SourceString);
			sb.Remove(start, length);
			sb.Insert(start, ReplaceString);
			SourceString = sb.ToString();

			return remainder;
		}

		public static string Replace(ref StringBuilder SourceString, int start, int length, String ReplaceString)
		{
			string remainder = string.Empty;

			//sets the size of the replace
			if (ReplaceString.Length < length) { ReplaceString = ReplaceString.PadRight(length); }
			if (ReplaceString.Length > length)
			{
				remainder = ReplaceString.Substring(length);
				ReplaceString = ReplaceString.Substring(0, length);
			}

			//does the actual replace
			SourceString.Remove(start, length);
			SourceString.Insert(start, ReplaceString);

			return remainder;
		}

		public static Boolean IsWordDelimiter(String delimiter)
		{
			string WORD_DELIMITERS = "^.;-:,()\"[]{}#@*&%'<>\\/?! \n\r\t";
			Boolean rtnvalue = false;

			// Null and empty return false. Otherwise the check is a substring search, so a
			// multi-character argument such as "()" also returns true.
			if (delimiter == null) { rtnvalue = false; }
			else if (delimiter == "") { rtnvalue = false; }
			else if (WORD_DELIMITERS.IndexOf(delimiter) >= 0) { rtnvalue = true; }

			return rtnvalue;
		}

		public static Boolean IsWord(String str)
		{
			// Drops the first and last character and uses the rest, unescaped, as a word-bounded
			// pattern against the whole string. For xabcx the pattern is \babc\b, which fails
			// because abc has letters on both sides. Strings shorter than two characters throw.
			String wordPattern = "\\b" + str.Substring(1, str.Length - 2) + "\\b";
			return Regex.IsMatch(str, wordPattern);
		}

		/// <summary>
		/// Checks that the text parses as an invariant-culture decimal and returns it unchanged.
		/// Blank text passes through, and 12a throws ArgumentException.
		/// </summary>
		private static string NumericValue(string value)
		{
			decimal parsed;
			if (value.Trim() != "" && !decimal.TryParse(value, NumberStyles.Number, CultureInfo.InvariantCulture, out parsed))
			{
				throw new ArgumentException("Value is not numeric: " + value);
			}
			return value;
		}
	}
}
