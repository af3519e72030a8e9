namespace SyriRia
{
    /// <summary>
    /// Registry settings under full HKEY_... key paths: GetSetting and SaveSetting, for int and
    /// string values, as QuaneRo.RegEdit has them.
    /// </summary>
    public class RegEdit : QuaneRo.RegEdit
    {
    }
}
