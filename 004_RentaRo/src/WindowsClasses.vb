Imports System.Reflection
Imports System.Security.Principal
Imports System.DirectoryServices.AccountManagement
Public Class WindowsClasses
    '###################################################################################################
    '#### Get user account name
    '###################################################################################################
    Public Shared Function GetUserId() As String

        'Get user name
        Dim ci As WindowsIdentity = WindowsIdentity.GetCurrent()
        Dim strUserNA As String = ci.Name.Substring(ci.Name.IndexOf("\") + 1)

        Return strUserNA
    End Function
    '###################################################################################################
    '#### Get current date and time
    '###################################################################################################
    Public Shared Function GetCurrentDateAndTime() As Date

        ' Local machine time, not UTC.
        Dim dcurrentDateTime As Date = DateTime.Now

        Return dcurrentDateTime
    End Function
    '###################################################################################################
    '#### Get userprincipal from user
    '###################################################################################################
    Public Shared Function GetUserPrincipal() As UserPrincipal

        'Get UserPrincipal from user
        Dim up1 As UserPrincipal = UserPrincipal.Current

        ' Returns the directory's principal for the account running the process.
        Return up1
    End Function
    '###################################################################################################
    '#### ProjectVersion
    '###################################################################################################
    Public Shared Function VersionNumber() As String

        Dim Version As Version
        Dim Str As String

        Version = Assembly.GetExecutingAssembly.GetName.Version
        ' Major, Minor and Build, so version 1.2.3 gives "1.2.3".
        Str = Version.Major.ToString + "." + Version.Minor.ToString + "." + Version.Build.ToString
        Return Str

    End Function
End Class
