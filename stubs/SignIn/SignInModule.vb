' Stand-in for the product's sign-in, which is not rebuilt here: on a new session it puts into the session
' what the sign-in would, each value from the web.config appSetting of the same name.
Public Class SignInModule
    Implements IHttpModule

    Public Sub Init(application As HttpApplication) Implements IHttpModule.Init
        AddHandler application.PostAcquireRequestState, AddressOf SignIn
    End Sub

    Private Sub SignIn(sender As Object, e As EventArgs)
        Dim session As SessionState.HttpSessionState = HttpContext.Current.Session
        If session Is Nothing OrElse Not session.IsNewSession Then Return
        For Each name As String In {"UserID", "CultureInfo", "UserCultureInfo", "ScreenResolution", "BuildNo", "PassiveNode"}
            session(name) = ConfigurationManager.AppSettings(name)
        Next
    End Sub

    Public Sub Dispose() Implements IHttpModule.Dispose
    End Sub

End Class
