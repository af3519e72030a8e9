/*
 * Holds the metadata of one field of a document type, read through DbArchiveIF calls for a given
 * type handle and field position. RemoteGetField drives the loading: it reads name and flags
 * first, stops early for fields that should be skipped, and only then reads display name, comment,
 * maximum length, size and type. Each private reader stores its result and sets a matching b-flag.
 * Information checks three of those flags to decide whether enough has been loaded to build a
 * summary.
 */
using System;

namespace DbArchiveLib
{
	/// Class Field describes one field of a document type
	public class Field
	{
		/// Property: Permissions
		public int Permissions
		{
			get
			{
				return m_Permissions;
			}
		}
		/// Property: DocumentType
		public IDocumentType DocumentType
		{
			get
			{
				return m_DocumentType;
			}
		}
		/// Property: Position
		public int Position
		{
			get
			{
				return m_Position;
			}
		}
		/// Property: Size
		public int Size
		{
			get
			{
				return m_size;
			}
		}
		/// Property: name
		public string Name
		{
			get
			{
				return m_name;
			}
		}

		/// Property: DisplayName
		public string DisplayName
		{
			get
			{
				return m_displayname;
			}
		}


		/// Property: Comment
		public string Comment
		{
			get
			{
				return m_comment;
			}
		}
		
		/// Property: maxlength
		public int Maxlength
		{
			get
			{
				return m_maxlength;
			}
		}
	
		/// Property: type
		public int Type
		{
			get
			{
				return m_type;
			}
		}
		
		private string m_name;
		private bool bname;

		private string m_displayname;
		private bool bdisplayname;

		private string m_comment;
		private bool bcomment;

		private int m_maxlength;
		private bool bmaxlength;

		private int m_type;
		private bool btype;
		
		private int m_size;
		private bool bsize;

		private int m_Position;

		private IDocumentType m_DocumentType;
		
		private int m_Permissions;
		private bool bpermissions;
		
		/// Function: Field
		public Field()
		
		{
			m_name = null;
			m_displayname=null;
			m_comment=null;
			m_maxlength=0;
			m_type=0;
			m_size=0;
			m_Position=0;
			m_DocumentType=null;
			m_Permissions=0;

		}

		/// <summary>
		/// Returns false for fields to skip: hidden by their flags, with no name or an empty name,
		/// or with a name starting with an underscore. For those, only name and flags are loaded.
		/// The ref type is 1 for ordinary fields, 2 when the name is exactly "FTS" and 3 when it is
		/// exactly "BLOB".
		/// </summary>
		public bool RemoteGetField(int hdoctype,int pos,IDocumentType idoctype,ref int type)
		{
			type = 1;
			
			m_Position = pos;
			m_DocumentType = idoctype;
			
			RemoteGetFieldName(hdoctype,pos);
			RemoteGetFieldFlags(hdoctype,pos);
			// The flags must be read before this test, and the name before the checks that follow.
			if(Convert.ToBoolean(m_Permissions & (int)ELookupFlags.edbcs_field_hidden ))
			{
				return false;
			}
			// The name stays null when the name call returns 0 on a new Field.
			if(m_name==null)
			{
				return false;
			}
			if(m_name.Length==0)
			{
				return false;
			}
			// Substring(0,1) is reached only after the length check, so a name always has at least
			// one character here.
			if(m_name.Substring(0,1) =="_")
			{
				return false;
			}
			if(m_name=="FTS")
			{
				type = 2;
			}
			if(m_name=="BLOB")
			{
				type = 3;
			}
			
			RemoteGetFieldDisplayName(hdoctype,pos);
			RemoteGetFieldComment(hdoctype,pos);
			RemoteGetFieldMaxLength(hdoctype,pos);
			RemoteGetFieldSize(hdoctype,pos);
			RemoteGetFieldType(hdoctype,pos);			
			// This comparison ignores case, so "blob" also gets "Image ID" while type stays 1. It
			// runs after the display name read, so it replaces whatever that read stored.
			if(m_name.ToUpper()=="BLOB")
			{
				m_displayname ="Image ID";
			}

			return true;
		}

		/// Function: Name
		private string RemoteGetFieldName(int hdoctype,int pos)
		{
			int n=0;
			
			System.Text.StringBuilder p = new System.Text.StringBuilder(256);
			
			n=DbArchiveIF.DbCSGetFieldName(hdoctype,pos,p,256);
			// A zero return leaves m_name and bname untouched, and null is returned.
			if(n==0)
			{
				return null;
			}

			m_name = p.ToString();
			bname = true;

			return m_name;

		}

		/// Function: DisplayName
		private string RemoteGetFieldDisplayName(int hdoctype,int pos)
		{
			int n=0;
			
			System.Text.StringBuilder p = new System.Text.StringBuilder(256);			
			// Same pattern as the name reader: the buffer capacity and the length argument are
			// both 256, and the text is kept only on a nonzero return.
			n=DbArchiveIF.DbCSGetFieldDisplayName(hdoctype,pos,p,256);
			if(n==0)
			{
				return null;
			}

			m_displayname = p.ToString();
			bdisplayname = true;

			return m_displayname;
		}

		/// Function: Comment
		private string RemoteGetFieldComment(int hdoctype,int pos)
		{
			int n=0;
			
			System.Text.StringBuilder p = new System.Text.StringBuilder(256);			
			n=DbArchiveIF.DbCSGetFieldComment(hdoctype,pos,p,256);
			if(n==0)
			{
				return null;
			}

			m_comment = p.ToString();
			bcomment = true;

			return m_comment;
		}
		
		/// Function: MaxLength
		private int RemoteGetFieldMaxLength(int hdoctype,int pos)
		{
			m_maxlength = DbArchiveIF.DbCSGetFieldMaxLen(hdoctype,pos);
			bmaxlength = true;

			return m_maxlength;
		}
		
		/// Function: Size
		private int RemoteGetFieldSize(int hdoctype,int pos)
		{
			m_size = DbArchiveIF.DbCSGetFieldSize(hdoctype,pos);
			bsize = true;
			
			return m_size;
		}

		/// Function: Flags
		private int RemoteGetFieldFlags(int hdoctype,int pos)
		{
			m_Permissions=DbArchiveIF.DbCSGetFieldFlags(hdoctype,pos);
			bpermissions = true;

			return m_Permissions;
		}
		
		/// Function: Type
		private int RemoteGetFieldType(int hdoctype,int pos)
		{
			int n = 0;
			// The value written into n is not used.
			m_type = DbArchiveIF.DbCSGetFieldType(hdoctype,pos,ref n);
			btype = true;

			return m_type;
		}

		/// Function: Information
		public string Information()
		{
			string type="";
			string info="";
			// Returns null until type, name and max length have all been loaded, which needs
			// RemoteGetField to pass every skip check and a successful name call.
			if((!btype)||(!bname)||(!bmaxlength))
			{
			    return null;
			}
			// A type matching none of these branches leaves type empty, so the result ends in ":".
			if(m_type ==ETypes.edbcs_blob)
			{
				type = "Blob";
			}
			else if(m_type == ETypes.edbcs_byte)
			{
				type = "Byte";
			}
			else if(m_type == ETypes.edbcs_currency)
			{
				type = "Currency";
			}
			else if(m_type == ETypes.edbcs_date)
			{
				type = "Date";
			}
			else if(m_type == ETypes.edbcs_dword)
			{
				type = "Dword";
			}
			else if(m_type == ETypes.edbcs_float)
			{
				type = "Floating point";
			}
			else if(m_type == ETypes.edbcs_int16)
			{
				type = "Int16";
			}
			else if(m_type == ETypes.edbcs_int32)
			{
				type = "Int32";
			}
			else if(m_type == ETypes.edbcs_int8)
			{
				type = "Int8";
			}
			else if(m_type == ETypes.edbcs_integer)	
			{
				type = "Integer";
			}
			else if(m_type == ETypes.edbcs_string)
			{
				type = "String";
			}
			else if(m_type == ETypes.edbcs_time)
			{
				type = "Time";
			}
			else if(m_type == ETypes.edbcs_word)	
			{
				type = "Word";
			}
			else if(m_type == ETypes.edbcs_unknown)	
			{
				type = "Unknown";
			}
			else if(m_type == ETypes.edbcs_ascii)	
			{
				type = "ASCII";
			}
			else if(m_type == ETypes.edbcs_utf8)    
			{
				type = "UTF-8";
			}
			info = m_name + ":" + type;
			// Only strings get the length, for example "Title:String(40)" when the max length is
			// 40.
			if(m_type == ETypes.edbcs_string)
			{
				info+="("+m_maxlength+")";
			}
			return info;
		}
	}
}
