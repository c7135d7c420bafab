''' <summary>
''' The status window: one line for each Form_Status_Dodaj_Opis.
''' </summary>
Public Class Form_Status
    Inherits Form

    Public ReadOnly Lista As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .HeaderStyle = ColumnHeaderStyle.None}

    Public Sub New()
        Text = "Status"
        Size = New Size(640, 320)
        Lista.Columns.Add("", 1200)
        Controls.Add(Lista)
    End Sub

End Class
