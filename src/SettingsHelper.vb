Imports System.Xml

Public Class SettingsHelper

    ''' <summary>
    ''' Shared by every call: SetSetting holds it for its whole read-modify-write, and GetSetting
    ''' holds it only while parsing.
    ''' </summary>
    Private Shared m_LockObject As New Object()

    ''' <summary>
    ''' Stores value as the text of root/name/settingName in the XML string passed by reference,
    ''' creating missing elements and writing the whole document back. Example: empty source, name
    ''' "A", setting "B" and value "1" give
    ''' &lt;xml&gt;&lt;A&gt;&lt;B&gt;1&lt;/B&gt;&lt;/A&gt;&lt;/xml&gt;.
    ''' </summary>
    Public Shared Sub SetSetting(ByRef xmlSource As String, name As String, settingName As String, value As String)
        SyncLock (m_LockObject)
            Dim doc As New XmlDocument
            Dim m As XmlNode = Nothing
            ' A null or empty source starts a new document with root xml; an existing root is kept
            ' whatever it is called.
            If (String.IsNullOrEmpty(xmlSource)) Then
                m = doc.CreateElement("xml")
                doc.AppendChild(m)
            Else
                doc.LoadXml(xmlSource)
                m = doc.DocumentElement
            End If
            ' name and settingName serve both as XPath steps and as element names, so they must be
            ' plain element names.
            Dim nmain As XmlNode = m.SelectSingleNode(name)
            If (nmain Is Nothing) Then
                nmain = doc.CreateElement(name)
                m.AppendChild(nmain)
            End If
            Dim n As XmlNode = nmain.SelectSingleNode(settingName)
            If (n Is Nothing) Then
                n = doc.CreateElement(settingName)
                nmain.AppendChild(n)
            End If
            n.InnerText = value
            xmlSource = doc.OuterXml
        End SyncLock
    End Sub

    ''' <summary>
    ''' Returns the text at root/name/settingName, or defaultValue when the source is empty, an
    ''' element is missing or the text is empty, so a stored empty string reads back as the default.
    ''' </summary>
    Public Shared Function GetSetting(ByRef xmlSource As String, name As String, settingName As String, defaultValue As String) As String
        Dim doc As New XmlDocument
        If Not String.IsNullOrEmpty(xmlSource) Then
            Dim m As XmlNode
            SyncLock (m_LockObject)
                doc.LoadXml(xmlSource)
            End SyncLock
            m = doc.DocumentElement
            If Not m Is Nothing Then
                Dim nmain As XmlNode = m.SelectSingleNode(name)
                If Not (nmain Is Nothing) Then
                    Dim n As XmlNode = nmain.SelectSingleNode(settingName)
                    If Not n Is Nothing Then
                        If Not String.IsNullOrEmpty(n.InnerText) Then
                            Return n.InnerText
                        End If
                    End If
                End If
            End If
        End If
        Return defaultValue
    End Function

    Public Shared Sub UpgradeAndRepair()
        Try
            Dim c As System.Configuration.Configuration = System.Configuration.ConfigurationManager.OpenExeConfiguration(Configuration.ConfigurationUserLevel.PerUserRoamingAndLocal)
            ' The flag lets Upgrade copy earlier settings only until it is saved as True.
            If My.Settings.Upgraded = False Then
                My.Settings.Upgrade()
                My.Settings.Upgraded = True
                My.Settings.Save()
            End If
        Catch ex As Configuration.ConfigurationErrorsException
            ' The file named by the exception, or by its inner exception when that name is empty,
            ' is deleted so later loads no longer read it.
            Dim configFileName As String = ex.Filename
            If String.IsNullOrEmpty(configFileName) Then
                ' https://stackoverflow.com/questions/3094913/c-sharp-2-0-configurationerrorsexception-filename-property-returns-empty-strin
                Dim ex2 As Configuration.ConfigurationErrorsException = TryCast(ex.InnerException, Configuration.ConfigurationErrorsException)
                If ex2 IsNot Nothing Then
                    configFileName = ex2.Filename
                End If
            End If
            ' File.Exists is False for an empty name, so nothing is deleted when neither exception
            ' names a file.
            If IO.File.Exists(configFileName) Then
                IO.File.Delete(configFileName)
            End If
            vMixMain.WriteLog(LogType.Debug, "Corrupt configuration has been repaired", "SettingsXML")
        End Try
    End Sub


End Class
