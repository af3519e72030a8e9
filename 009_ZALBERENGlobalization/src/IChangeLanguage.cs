namespace ZALBEREN.Globalization
{
	/// <summary>
	/// IChangeLanguage implements the ChangeLanguage function to change the control language
	/// </summary>
	public interface IChangeLanguage
	{
		/// <summary>
		/// Takes no language argument, so implementers must obtain the current language themselves.
		/// </summary>
		void ChangeLanguage();
	}
}
