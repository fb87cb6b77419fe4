' Carries an integer percentage as event data, stored and returned unchanged with no range check.
Option Strict On
Option Explicit On

Namespace LandaDor
Public Class ThreshHoldEventArgs
    Inherits EventArgs
    Public Property Percent() As Integer
        Get
            Return p_Percent
        End Get
        Set(ByVal value As Integer)
            p_Percent = value
        End Set
    End Property
    Private p_Percent As Integer
End Class
End Namespace
