Partial Public Class WinFormsApplicationContext

  ''' <summary>
  ''' Reads the key from the appSettings section of the application's configuration file. Returns
  ''' Nothing (the default of T) when the key is absent. Derived contexts may read their own settings.
  ''' </summary>
  Public Overridable Function GetApplicationSetting(Of T)(settingKey As String) As T Implements IApplicationContext.GetApplicationSetting
    Dim settingValue As String = Configuration.ConfigurationManager.AppSettings(settingKey)
    If settingValue Is Nothing Then Return Nothing
    Return CType(CObj(settingValue), T)
  End Function

End Class
