' A splash form whose load handler and background painting override are empty.
Namespace LandaDor
Public NotInheritable Class SplashScreen

  Private Sub SplashScreen1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

  End Sub

  Protected Overloads Overrides Sub OnPaintBackground(e As System.Windows.Forms.PaintEventArgs)

  End Sub

End Class
End Namespace
