Imports Microsoft.Win32
Public Class WebHelper

    ''' <summary>
    ''' The value is per user and keyed by this process's file name, so a renamed executable needs
    ''' its own entry. Call this before any WebBrowser control is created.
    ''' </summary>
    Public Shared Sub ConfigureWebBrowserFeatures()
        'IE Keyboard shortcuts fail in WebBrowser control https://connect.microsoft.com/VisualStudio/feedback/details/3107706/ie-keyboard-shortcuts-fail-in-webbrowser-control
        'WebBrowser Control Features: http://msdn.microsoft.com/en-us/library/ee330730(v=vs.85).aspx#browser_emulation
        Dim appname = Process.GetCurrentProcess().ProcessName & ".exe"
        Dim ieval = 11001 'IE11. Webpages containing standards-based !DOCTYPE directives are displayed in IE11 Standards mode. http://msdn.microsoft.com/en-us/library/ee330730(v=vs.85).aspx#browser_emulation
        Microsoft.Win32.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\Internet Explorer\Main\FeatureControl\FEATURE_BROWSER_EMULATION", appname, ieval, RegistryValueKind.DWord)
    End Sub
End Class
