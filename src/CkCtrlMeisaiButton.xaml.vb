' Wraps a single button, btnMeisai, so a host can set its enabled state, caption and tag through
' properties and handle its click as OnMeisaiClick. Content and Tag are read back as strings
' through ConvStr.
Imports System.Windows
Imports System.Windows.Controls

Public Class CkCtrlMeisaiButton
    Public Property IsMeisaiEnabled As Boolean
        Get
            Return btnMeisai.IsEnabled
        End Get
        Set(value As Boolean)
            btnMeisai.IsEnabled = value
        End Set
    End Property
    Public Property IsMeisaiContent As String
        Get
            Return ConvStr(btnMeisai.Content)
        End Get
        Set(value As String)
            btnMeisai.Content = value
        End Set
    End Property
    Public Property IsMeisaiTag As String
        Get
            Return ConvStr(btnMeisai.Tag)
        End Get
        Set(value As String)
            btnMeisai.Tag = value
        End Set
    End Property

    Public Event OnMeisaiClick(ByVal sender As Object, ByVal e As RoutedEventArgs)

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub btnMeisai_Click(sender As Object, e As RoutedEventArgs) Handles btnMeisai.Click
        RaiseEvent OnMeisaiClick(sender, e)
    End Sub

    ''' <summary>
    ''' TryCast yields Nothing for any value that is not a String, such as an Integer tag, so the
    ''' getters return String.Empty instead of converting. Nothing and "" both come back as
    ''' String.Empty.
    ''' </summary>
    Private Function ConvStr(ByVal Val As Object) As String
        Try
            Dim Str As String = TryCast(Val, String)
            If (String.IsNullOrEmpty(Str)) Then Str = String.Empty
            Return Str
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

End Class
