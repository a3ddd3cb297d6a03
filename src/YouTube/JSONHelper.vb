' Turns JSON text into an XmlDocument and offers two string helpers for the YouTube classes.
' Escape prepares values for hand-built JSON request bodies. GetParameterValue pulls a quoted
' value out of raw JSON text without parsing it, as the error exception does with failed replies.
Imports System.Runtime.Serialization.Json
Imports System.Text
Imports System.Xml

Namespace YouTube

    Friend Class JSONHelper

        ''' <summary>
        ''' The text is encoded as UTF-8 bytes for the framework JSON reader, which presents JSON as
        ''' XML under a root element named root, with each array entry as an item element; the
        ''' callers' XPath queries rely on that shape, and the reader enforces its default quotas.
        ''' </summary>
        Public Shared Function ConvertToXML(jsonData As String) As XmlDocument
            Dim charByteArray As Byte() = Encoding.UTF8.GetBytes(jsonData)
            Dim quotas As New XmlDictionaryReaderQuotas()
            Dim jsonReader As XmlDictionaryReader = JsonReaderWriterFactory.CreateJsonReader(charByteArray, quotas)
            Dim xml As New XmlDocument()
            xml.Load(jsonReader)
            Return xml
        End Function

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Backslash-escapes double quote, slash and backslash, and writes CR and LF as \r and \n;
        ''' every other character is copied unchanged.
        ''' </summary>
        Public Shared Function Escape(value As String) As String
            Dim j As New System.Text.StringBuilder
            Dim c As Char
            For Each c In value
                Select Case c
                    Case """"c, "/"c, "\"c
                        j.Append("\" & c)
                        Exit Select
                    Case ControlChars.Cr
                        j.Append("\r")
                        Exit Select
                    Case ControlChars.Lf
                        j.Append("\n")
                        Exit Select
                    Case Else
                        j.Append(c)
                        Exit Select
                End Select
            Next
            Return j.ToString()
        End Function

        ''' <summary>
        ''' Works on plain text: finds the first occurrence of name, skips to the next colon, and
        ''' returns the text between the next two double quotes, or Nothing when any step finds
        ''' nothing. For name error_description and json {"error_description":"bad token"}, the
        ''' remainder after the colon is "bad token"} and the result is bad token.
        ''' </summary>
        Public Shared Function GetParameterValue(json As String, name As String) As String
            If json Is Nothing Then Return Nothing

            If Not json.Contains(name) Then Return Nothing

            Dim i As Integer

            i = json.IndexOf(name)
            If i >= 0 Then
                i += name.Length

                json = json.Substring(i)
                'now there can be a number of ":", strip till the first ":"
                If json.Contains(":") Then
                    i = json.IndexOf(":")
                    If i >= 0 Then
                        json = json.Substring(i + 1)

                        'then find the starting and ending " of the paramter value.
                        i = json.IndexOf("""")
                        If i >= 0 Then
                            json = json.Substring(i + 1)

                            i = json.IndexOf("""")
                            If i >= 0 Then
                                Return json.Substring(0, i)
                            End If
                        End If
                    End If
                End If
            End If

            Return Nothing
        End Function

    End Class

End Namespace
