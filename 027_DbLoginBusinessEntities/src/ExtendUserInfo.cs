/*
 * Builds a UserInfo from another one, adding its own change-tracking flags. It copies the
 * identity, name, email, handle and account-type fields, and copies Password only when that value
 * is not null.
 */
namespace DbLogin.BusinessEntities
{
	public class ExtendUserInfo : UserInfo
	{
		public ExtendUserInfo(UserInfo baseObj)
		{
			IsNew = false;
			IsDeleted = false;
			IsDirty = false;

			UserName = baseObj.UserName;
			UID = baseObj.UID;
			ForeName = baseObj.ForeName;
			SurName = baseObj.SurName;
			Email = baseObj.Email;
			Handle = baseObj.Handle;
			AccountType = baseObj.AccountType;
			if (baseObj.Password != null)
				Password = baseObj.Password;
		}
		public bool IsDirty { get; set; }
		public bool IsDeleted { get; set; }
		public bool IsNew { get; set; }
		
	}
}
