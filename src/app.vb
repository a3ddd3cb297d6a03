' Wraps native Windows calls through platform invoke. BrowserHelper sets one WinINet option, and
' CredentialsAPI stores and reads generic string credentials in the Windows Credential Manager by
' target name. WriteCredential copies the text into unmanaged memory, passes the CREDENTIAL
' structure to CredWriteW and frees that memory afterwards. ReadCredential gets a system-owned
' pointer, copies the structure and text into managed values, and must release the pointer with
' CredFree. The structure and enums mirror the native layout, so their field order and values must
' not change.
Imports System.Runtime.InteropServices

Public Class BrowserHelper
    Private Declare Auto Function InternetSetOption Lib "wininet.dll" Alias "InternetSetOption" (ByVal hInternet As IntPtr, ByVal dwOption As Integer, ByVal lpBuffer As IntPtr, ByVal dwBufferLength As Integer) As Boolean


    Public Shared Sub DisableCookies()
        Dim optionValue As Integer = 3
        ' The option value is a 32-bit integer, so four bytes are allocated, and they are freed in
        ' Finally even if the call throws.
        Dim optionMemory As IntPtr = Marshal.AllocCoTaskMem(4)
        Try
            Marshal.WriteInt32(optionMemory, optionValue)
            ' A null handle is passed instead of a session handle, and the Boolean result is
            ' ignored.
            InternetSetOption(IntPtr.Zero, 81, optionMemory, 4)
        Finally
            Marshal.FreeCoTaskMem(optionMemory)
        End Try
    End Sub

End Class


Public Class CredentialsAPI

    ''' <summary>
    ''' Sequential layout and Unicode strings match the native wide-character structure field for
    ''' field, so reordering fields would break marshaling.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=System.Runtime.InteropServices.CharSet.Unicode)>
    Private Structure CREDENTIAL
        Public Flags As CRED_FLAGS
        Public Type As CRED_TYPE
        <MarshalAs(UnmanagedType.LPWStr)> Public TargetName As String
        <MarshalAs(UnmanagedType.LPWStr)> Public Comment As String
        Public LastWritten As System.Runtime.InteropServices.ComTypes.FILETIME
        Public CredentialBlobSize As Integer
        Public CredentialBlob As IntPtr
        Public Persist As CRED_PERSIST
        Public AttributeCount As Integer
        Public CredAttribute As IntPtr
        <MarshalAs(UnmanagedType.LPWStr)> Public TargetAlias As String
        <MarshalAs(UnmanagedType.LPWStr)> Public Username As String
    End Structure

    Private Enum CRED_PERSIST As Integer
        SESSION = 1
        LOCAL_MACHINE = 2
        ENTERPRISE = 3
    End Enum

    <Flags>
    Private Enum CRED_FLAGS As Integer
        NONE = 0
        PROMPT_NOW = &H2
        USERNAME_TARGET = &H4
    End Enum

    Private Enum CRED_TYPE As Integer
        GENERIC = 1
        DOMAIN_PASSWORD = 2
        DOMAIN_CERTIFICATE = 3
        DOMAIN_VISIBLE_PASSWORD = 4
        MAXIMUM = 5
    End Enum

    Public Shared Function ReadCredential(ByVal szName As String) As String

        Dim credentialPtr As IntPtr = IntPtr.Zero

        If (CredReadW(szName, CRED_TYPE.GENERIC, 0, credentialPtr)) Then
            Try
                ' Copies the native structure into a managed value so its fields can be read
                ' before the buffer is freed.
                Dim credential As CREDENTIAL = CType(Marshal.PtrToStructure(credentialPtr, GetType(CREDENTIAL)), CREDENTIAL)

                ' Returns Nothing when no credential exists or its blob is empty. The text is read
                ' to the end of the blob, two bytes a character.
                If (credential.CredentialBlobSize > 0) Then
                    Return Marshal.PtrToStringUni(credential.CredentialBlob, credential.CredentialBlobSize \ 2)
                End If

            Finally
                ' This also runs after the Return above, which is fine because the returned string
                ' has already been copied out of the buffer.
                CredFree(credentialPtr)
            End Try
        End If

        Return Nothing
    End Function

    Public Shared Sub WriteCredential(ByVal szName As String, szValue As String)

        Dim credential As New CREDENTIAL()

        credential.Type = CRED_TYPE.GENERIC
        credential.TargetName = szName

        credential.Flags = CRED_FLAGS.NONE
        credential.CredentialBlob = Marshal.StringToHGlobalUni(szValue)
        credential.CredentialBlobSize = (szValue.Length * 2) + 1
        ' LOCAL_MACHINE persistence keeps the credential beyond the current logon session.
        credential.Persist = CRED_PERSIST.LOCAL_MACHINE

        Try
            CredWriteW(credential, 0)
        Finally
            ' The unmanaged copy of the text is freed once CredWriteW returns, and the write
            ' result is ignored.
            Marshal.FreeHGlobal(credential.CredentialBlob)
        End Try

    End Sub

    <DllImportAttribute("advapi32.dll", EntryPoint:="CredReadW", CharSet:=CharSet.Unicode, SetLastError:=True)>
    Private Shared Function CredReadW(ByVal target As String, ByVal type As CRED_TYPE, ByVal reservedFlag As UInt32, ByRef credentialPtr As IntPtr) As Boolean
    End Function

    <DllImportAttribute("advapi32.dll", EntryPoint:="CredWriteW", CharSet:=CharSet.Unicode, SetLastError:=True)>
    Private Shared Function CredWriteW(ByRef credential As CREDENTIAL, ByVal Flags As UInt32) As Boolean
    End Function

    <DllImportAttribute("advapi32.dll", EntryPoint:="CredFree")>
    Private Shared Sub CredFree(ByVal Buffer As IntPtr)
    End Sub

End Class
