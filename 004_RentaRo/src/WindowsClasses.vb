' Reports who runs the add-in and which build it is, for the command banners and similar uses.
' Each function is a stateless shared wrapper around one .NET identity, clock or reflection call,
' so they need no setup and can be called in any order.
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
        Return ci.Name.Substring(ci.Name.IndexOf("\") + 1)
    End Function
    '###################################################################################################
    '#### Get current date and time
    '###################################################################################################
    Public Shared Function GetCurrentDateAndTime() As Date

        ' DateTime.Now is local machine time, not UTC.
        Return DateTime.Now
    End Function
    '###################################################################################################
    '#### Get userprincipal from user
    '###################################################################################################
    Public Shared Function GetUserPrincipal() As UserPrincipal

        Return UserPrincipal.Current
    End Function
    '###################################################################################################
    '#### ProjectVersion
    '###################################################################################################
    Public Shared Function VersionNumber() As String

        ' GetExecutingAssembly is the assembly holding this class, so the banners show the
        ' add-in's version, not the host application's.
        Dim Version As Version = Assembly.GetExecutingAssembly.GetName.Version
        ' Major, Minor and Build, so version 1.2.3 gives "1.2.3".
        Return Version.Major.ToString + "." + Version.Minor.ToString + "." + Version.Build.ToString

    End Function
End Class
