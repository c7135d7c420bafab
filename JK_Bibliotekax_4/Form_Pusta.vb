''' <summary>
''' The base window: a status bar (TSL_Status) and the "Opcje" button that opens the settings
''' dialog.
''' </summary>
Public Class Form_Pusta
    Inherits Form

    Public WithEvents TSL_Status As New ToolStripStatusLabel
    Public WithEvents _Form_Opcje As New Button With {.Text = "Opcje"}

    Public Sub New()
        Dim pasek As New StatusStrip
        pasek.Items.Add(TSL_Status)
        Controls.Add(pasek)
        Controls.Add(_Form_Opcje)
    End Sub

    Private Sub _Form_Opcje_Click(sender As Object, e As EventArgs) Handles _Form_Opcje.Click
        Using okno As New Form_Opcje
            okno.ShowDialog(Me)
        End Using
    End Sub

End Class

Public Module Form_Pusta_Module

    Private Okno_Status As Form_Status

    Public Sub TSL_Status_Ustaw_IkoneTekst(okno As Form_Pusta, obraz As Image, tekst As String, b1 As Boolean, b2 As Boolean)
        okno.TSL_Status.Image = obraz
        okno.TSL_Status.Text = tekst
    End Sub

    ''' <summary>
    ''' Adds a line to the status window, opened on first use. A leading #C shows the line red,
    ''' #S highlighted; the marker is not shown. The other arguments change nothing here.
    ''' </summary>
    Public Sub Form_Status_Dodaj_Opis(opis As String, b1 As Boolean, s1 As String, b2 As Boolean, b3 As Boolean)
        If Okno_Status Is Nothing OrElse Okno_Status.IsDisposed Then
            Okno_Status = New Form_Status
            Okno_Status.Show()
        End If
        Dim wiersz As New ListViewItem(opis)
        If opis.StartsWith("#C") Then
            wiersz.Text = opis.Substring(2)
            wiersz.ForeColor = Color.Red
        ElseIf opis.StartsWith("#S") Then
            wiersz.Text = opis.Substring(2)
            wiersz.BackColor = Color.LightGreen
        End If
        Okno_Status.Lista.Items.Add(wiersz).EnsureVisible()
    End Sub

    Public Sub Form_Status_Dodaj_Opis_Debug(opis As String, b1 As Boolean, s1 As String, b2 As Boolean)
        Debug.WriteLine(opis)
    End Sub

End Module
