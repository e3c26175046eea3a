' Shows the splash screen with a background image read from a resource embedded in this assembly
' when the form loads.
Imports System.Drawing
Imports System.Reflection

Imports ZalreNo.Application.Controls

Public Class CSplash
    Inherits SplashScreenForm

    Private Const BACKGROUND_RESOURCE As String = "Ronin.dragon_splash.png"

    Public Sub New()
        InitializeComponent()
    End Sub

#Region " Control Event Handlers "

    Private Sub OnLoadForm(ByVal sender As Object, ByVal args As EventArgs) Handles MyBase.Load

        BackgroundImage = LoadBackgroundImage()

    End Sub

#End Region

#Region " Private Methods "

    Private Function LoadBackgroundImage() As Image

        Dim assembly As Assembly = Me.GetType().Assembly()

        ' The resource name must match the embedded resource exactly, or no image stream is found.
        Return Image.FromStream(assembly.GetManifestResourceStream(BACKGROUND_RESOURCE))

    End Function

#End Region

End Class
