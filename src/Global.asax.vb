' Stand-in for the larger system's sign-in, which sets the session's default year,
' month and unit: here they are copied from appSettings of the same names in Web.config.
Imports System.Configuration

Public Class Global_asax
    Inherits System.Web.HttpApplication

    Sub Session_Start(ByVal sender As Object, ByVal e As EventArgs)
        For Each strKey As String In New String() {"Default_Year", "Default_Month", "Default_UnitNo"}
            Session(strKey) = ConfigurationManager.AppSettings(strKey)
        Next
    End Sub

End Class
