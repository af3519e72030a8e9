/*
 * Holds a named value with a status, a status message and a list of string-array options,
 * optionally bound to a Field. The bound Field's type drives both the Information summary and the
 * entry prompt shown for the value.
 */
using System;
using System.Collections.Generic;
using System.Text;

using ZALBEREN.Globalization;

namespace DbArchiveLib
{
	public class Tag
	{
		public List<String[]> Options
		{
			get
			{
				return m_options;
			}
			set
			{
				m_options = value;
			}
		}

		public string Value
		{
			get
			{
				return m_value;
			}
			set
			{
				m_value = value;
			}
		}
		public string Name
		{
			get
			{
				return m_name;
			}
			set
			{
				m_name = value;
			}
		}

		private string m_statusmessage = "";

		public string Information
		{
			get
			{
				// Null when no field is bound; otherwise the field's summary, which can itself be
				// null if its metadata was not loaded.
				if(m_field == null)
				{
					return null;
				}
				else
				{
					return m_field.Information();
				}
			}
		}

		public Field Field
		{
			get
			{
				return m_field;
			}
			set
			{
				m_field = value;
				// Binding a field overwrites Name with the field's name; a null value throws here
				// because Name is read from it.
				m_name = m_field.Name;
			}
		}
		public int Status
		{
			get
			{
				return m_status;
			}
			set
			{
				m_status = value;
			}
		}
		public string StatusMessage
		{
			get
			{
				return m_statusmessage;
			}
			set
			{
				m_statusmessage = value;
			}
		}

		private Field m_field;
		private int m_status;
		private string m_value;
		private string m_name;
		private List<String[]> m_options = new List<String[]>(); 


		/// Function: Tag
		public Tag()
		{
			m_field = null;
			m_status = 0;
			m_value = "";
			m_name = "";
		}

		public string EntryInstruction()
		{
		    int fieldType=0;
			if(m_field == null)
			{
				return null;
			}
			    
			fieldType=m_field.Type;
			// Every integer-like type, and float below, gets the same "DigitFormat" key and
			// default text.
			if((fieldType == ETypes.edbcs_int16) || (fieldType == ETypes.edbcs_int8) || (fieldType == ETypes.edbcs_int32) || (fieldType == ETypes.edbcs_integer) || (fieldType == ETypes.edbcs_byte) || (fieldType == ETypes.edbcs_word) || (fieldType == ETypes.edbcs_dword))
			{
				return MessageFactory.GetString("DigitFormat", "Enter digits 0-9");
			}
			else if(fieldType == ETypes.edbcs_float)
			{
				return MessageFactory.GetString("DigitFormat", "Enter digits 0-9");
			}
			else if(fieldType == ETypes.edbcs_date)	
			{
				// Date gets "DateFormat"; every other type, including string, time and blob, falls
				// to "StringFormat".
				return MessageFactory.GetString("DateFormat", "Enter date format dd/mm/yyyy");
			}
			else
			{
				return MessageFactory.GetString("StringFormat", "Enter string format");
			}
		}


	}
}
