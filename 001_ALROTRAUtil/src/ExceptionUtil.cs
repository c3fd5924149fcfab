using System;
using System.Reflection;
using System.Collections;
using System.Text;

namespace ALROTRA.Util
{
	public class ExceptionUtil
	{
		public static string GetAllMessages(Exception ex)
		{
			// Joins the message chain and adds a period between messages when needed. For example
			// "A" with inner "B." gives "A. B.".
			string msg = ex.Message;
			if (ex.InnerException != null)
			{
				if (!msg.EndsWith("."))
					msg += ".";
				msg = msg + " " + GetAllMessages(ex.InnerException);
			}
			return msg;

		}

		public static String ExceptionDump(Exception ex)
		{
			return ObjectDump(ex);
		}

		public static string ObjectDump(object obj)
		{
			// This table is shared across the whole recursion and marks objects already dumped, so
			// cycles end in "(truncated)".
			Hashtable dumpedObjects = new Hashtable();
			return ObjectDump(obj, 0, dumpedObjects);			
		}

		public static string ObjectDump(object o, int indentLevel, 
			Hashtable dumpedObjects)
		{
			Type itemType;
			StringBuilder sb = new StringBuilder();
			
			if (o==null)
			{
				sb.Append("(null)");
			}
			else
			{   
				//keep track of which objects have been dumped, to prevent infinite recursion
				dumpedObjects.Add(o,null);
				itemType = o.GetType();
				if (o is Exception)
				{
					//ignore <TargetSite>, since it seems to generate a loop
					System.Reflection.MethodBase obj = ((Exception)o).TargetSite;
					if ((obj != null) && (!dumpedObjects.ContainsKey(obj)))
						dumpedObjects.Add(obj, null);
				}
				sb.Append(itemType.Name);
				sb.Append(Environment.NewLine);
				foreach(PropertyInfo property in itemType.GetProperties())
				{
					// Indexed properties are skipped because they need arguments. A getter that
					// throws aborts the whole dump.
					if (property.CanRead && property.GetIndexParameters().Length == 0)
					{
						object propValue =property.GetValue(o, null);
						string propName = property.Name;
						sb.Append(DumpProperty(propName, propValue, 
							indentLevel, dumpedObjects));
					}
					
				}  
				// Collections also list their items, so a string property is dumped as text rather
				// than char by char.
				if (o is IEnumerable)
				{
					int counter=0;
					foreach(object item in (IEnumerable)o)
					{
						string propName = String.Format("item {0}", counter);
						sb.Append(DumpProperty(propName, item, 
							indentLevel, dumpedObjects));
						counter++;
					}
				}
			}
			return sb.ToString();
		}

		/// <summary>
		/// Handles the dumping of individual properties
		/// </summary>
		private static string DumpProperty(string propName, object propValue, 
			int indentLevel, Hashtable dumpedObjects)
		{
			string indentString="";
			int i;
			// One space per nesting level.
			for (i=0; i < indentLevel; i++)
				indentString += ' ';
			StringBuilder sb = new StringBuilder();

			// Primitives, enums, strings and null print inline. Everything else recurses one level
			// deeper.
			if ((propValue==null) ||
				(propValue.GetType().IsPrimitive) ||
				(propValue.GetType().IsEnum) ||
				(propValue.GetType() == typeof(string)))
			{
				//'simple' type - just append the name and value
				sb.Append(indentString);
				sb.Append(propName);
				sb.Append(": ");
				if (propValue == null)
					sb.Append("(null)");
				else if (propValue.GetType().IsEnum)
					sb.Append(Enum.GetName(propValue.GetType(), propValue));
				else
					sb.Append(propValue);
				sb.Append(Environment.NewLine);
			}
			else
			{
				sb.Append(indentString);
				sb.Append(propName);
				sb.Append(": ");
				//'complex' type - add some indirection, and append the object dump
				//check to see if this object has already been dumped so that we don't
				//have infinite recursion
				if (dumpedObjects.ContainsKey(propValue))
					sb.Append(propValue.ToString() + " (truncated)");
				else
					sb.Append(ObjectDump(propValue, indentLevel+1, 
						dumpedObjects));
				sb.Append(Environment.NewLine);
			}
			return sb.ToString();
		}



	}
}
