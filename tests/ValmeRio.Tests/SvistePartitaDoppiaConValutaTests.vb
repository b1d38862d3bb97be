Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the journal entry in currency (I_partita_doppia_ConValuta, Book-Keeping >
''' Enter Book-Keeping): a contact with no badge listed with a blank name, and the grid's edits of a
''' line's quantity and reserve number.
''' </summary>
Public Class SvistePartitaDoppiaConValutaTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>The user opens the entry: a contact with no badge is listed by its name in the contact
    ''' box (its name joined to a null badge gave a blank entry).</summary>
    <Fact>
    Public Sub UnContattoSenzaBadgeSiElencaColSuoNome()
        Azienda.Sql(Ditta.Db, "insert into contatti (IdContatto, NomeSocietà) values (5200, @p0)", "Fornitore Verdi")
        Dim contatti = CType(Controllo(Apri("I_partita_doppia_ConValuta"), "DataCombo2"), ComboBox)
        Assert.Contains("Fornitore Verdi ", contatti.Items.Cast(Of Object).Select(Function(i) contatti.GetItemText(i)))
    End Sub

    ''' <summary>The user enters a line with a quantity, then in the grid of the entry's lines clears
    ''' the quantity and types a reserve number: the quantity is stored as empty and the reserve
    ''' number on its line (the cleared cell stopped the form with an invalid cast; the reserve
    ''' number, its column name matched with a trailing space, was never stored).</summary>
    <Fact>
    Public Sub LaQuantitaCancellataEIlNumeroDiRiservaSiRegistranoDallaGriglia()
        Dim f = Apri("I_partita_doppia_ConValuta")
        Controllo(f, "Data").Text = "15/03/2024"
        Scegli(f, "DcProgetto", 10000001)
        Controllo(f, "Data_report").Text = "15/03/2024"
        Azienda.ModaliChiuse(Sub() Azienda.Evento(Controllo(f, "Data_report"), "OnKeyPress", New KeyPressEventArgs(ChrW(13))))
        Scegli(f, "DataCombo3", 1001)
        Azienda.ModaliChiuse(Sub()
                                 Scegli(f, "DCBItem", 100)
                                 Controllo(f, "Description").Text = "Acquisto sacchi"
                                 Controllo(f, "Quantita").Text = "2"
                                 Controllo(f, "Eurodepositi").Text = "250"
                                 Azienda.Evento(Controllo(f, "Eurodepositi"), "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
                             End Sub)
        Dim griglia = CType(Controllo(f, "DataGrid2"), DataGridView)
        For Each cella In {New Object() {"Quantita", DBNull.Value}, New Object() {"NrRes", 7}}
            griglia.CurrentCell = griglia.Rows(0).Cells(CStr(cella(0)))
            griglia.CurrentCell.Value = cella(1)
            Azienda.ModaliChiuse(Sub() Azienda.Evento(griglia, "OnCellEndEdit", New DataGridViewCellEventArgs(griglia.CurrentCell.ColumnIndex, 0)))
        Next
        Dim riga = Azienda.Sql(Ditta.Db, "select Quantita, NrRes from TempLgg" & CStr(Azienda.Campo("ApriDbSede", "NomePc"))).Rows(0)
        Assert.Equal({"", "7"}, {riga(0).ToString(), riga(1).ToString()})
    End Sub
End Class
