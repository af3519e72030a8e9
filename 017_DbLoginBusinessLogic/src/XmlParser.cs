using System.Collections.Generic;
using System.Xml;
using DbLogin.BusinessEntities;
using System.IO;

namespace DbLogin.BusinessLogic
{
	/// <summary>
	/// XmlParser defines the XML manipulation methods, such as;
	/// Load, find specify elements, etc.
	/// </summary>
	public class XmlParser
	{
		/// <summary>
		/// Define a xml reader instance
		/// </summary>
		static XmlReader _reader;
		/// <summary>
		/// Get an XmlReader by treating xmlString as XML
		/// </summary>
		/// <param name="xmlString"></param>
		public void Parse(string xmlString)
		{
			// The reader is held in a static field, so each call to Parse replaces the reader seen
			// by every XmlParser instance and every thread.
			_reader = XmlReader.Create(new System.IO.StringReader(xmlString));
		}

		/// <summary>
		/// Returns a new, empty user data instance for the given user name
		/// </summary>
		/// <param name="userName"></param>
		/// <returns>Empty UserDataInfo object</returns>
		public static UserDataInfo ParseUserElement(string userName)
		{
			return new UserDataInfo();
		}

		/// <summary>
		/// Returns a new, empty list of user data instances
		/// </summary>
		/// <returns></returns>
		public static List<UserDataInfo> ParseAllUsers()
		{
			return new List<UserDataInfo>();
		}
	}
}
