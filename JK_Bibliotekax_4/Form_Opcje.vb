''' <summary>
''' The settings dialog: one row for each entry of MyApp_Par_Dodatkowe with its stored value.
''' Zapisz writes them all to the registry; Anuluj changes nothing.
''' </summary>
Public Class Form_Opcje
    Inherits Form

    ''' <summary>
    ''' Holds the edit controls in the order of MyApp_Par_Dodatkowe, so Zapisz_Click pairs Pola(i)
    ''' with entry i by index alone.
    ''' </summary>
    Private ReadOnly Pola As New List(Of Control)

    Public Sub New()
        Text = "Opcje"
        Dim y = 12
        For Each parametr In MyApp_Par_Dodatkowe
            Controls.Add(New Label With {.Text = parametr.Nazwa, .Location = New Point(12, y + 3), .Width = 250})
            Dim pole As Control
            If parametr.Typ = JK_Struktury.MyApp_Par_Dodatkowe_Class.Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow.ComboBox Then
                Dim lista As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
                lista.Items.AddRange(parametr.Elementy)
                ' The stored text becomes the selection. With DropDownList, a stored value that is
                ' not among Elementy leaves nothing selected, and Zapisz then writes the list's
                ' empty Text.
                lista.SelectedItem = JK_Rejestry.Rejestr_Odczytaj(parametr.Nazwa, False).ToString
                pole = lista
            Else
                pole = New TextBox With {.Text = JK_Rejestry.Rejestr_Odczytaj(parametr.Nazwa, False).ToString}
            End If
            pole.Location = New Point(270, y)
            pole.Width = 250
            Controls.Add(pole)
            Pola.Add(pole)
            ' Each row sits 30 pixels below the one before. For example, three settings leave y at
            ' 102, which puts the buttons at 112 and makes the client height 147.
            y += 30
        Next
        Dim zapisz As New Button With {.Text = "Zapisz", .Location = New Point(364, y + 10)}
        ' DialogResult Cancel closes the modal dialog without writing anything. Setting it as the
        ' CancelButton also sends Esc here.
        Dim anuluj As New Button With {.Text = "Anuluj", .Location = New Point(445, y + 10), .DialogResult = DialogResult.Cancel}
        AddHandler zapisz.Click, AddressOf Zapisz_Click
        Controls.AddRange({zapisz, anuluj})
        CancelButton = anuluj
        ClientSize = New Size(532, y + 45)
    End Sub

    Private Sub Zapisz_Click(sender As Object, e As EventArgs)
        For i = 0 To Pola.Count - 1
            ' Text covers both kinds of row: a TextBox's contents or a ComboBox's selected item.
            ' Each value is written as a string under the entry's name.
            JK_Rejestry.Rejestr_Zapisz(MyApp_Par_Dodatkowe(i).Nazwa, Pola(i).Text, False)
        Next
        ' The dialog closes only after every value has been written.
        DialogResult = DialogResult.OK
    End Sub

End Class
