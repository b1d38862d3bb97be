' Keeps a lookup table named dizionario in step with several source tables, and imports worksheet
' rows from an open Excel workbook into a recordset. CaricaContiItaliano runs a fixed sequence of
' INSERT, DELETE and UPDATE statements through cn, building each one in the shared sql string,
' then edits two groups of rows through rrcd1. The two import routines walk the sheet from row 2
' with the shared counter VariabiliComuni.i and append one recordset row per non-blank sheet row.
' All three routines jump to an On Error handler that shows the error and calls ChiudiRrcd1, which
' closes rrcd1 only when it is open.
Imports System.Management
Imports Microsoft.Office.Interop
Imports ADODB

Partial Friend Class Avvio_utilities
	Inherits System.Windows.Forms.Form


    Private Sub CaricaContiItaliano()
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim i As Double
		Dim f As Double

        ' Length of the mastro prefix of a BudgetItem code, used as the Left() length for the
        ' 'GruppiCogeMastro' rows.
        Dim LunghezzamastroSE As Long

        Dim LunghezzamastroSEconto As Long
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        LunghezzamastroSE = CLng(Funzioni_base.Mastro_lungo())
        ' Adds the conto length plus one more character to the mastro length. For example, if
        ' Mastro_lungo gives 2 and Conto_lungo gives 3, the prefix length is 2+3+1 = 6.
        LunghezzamastroSEconto = CLng(LunghezzamastroSE + Funzioni_base.Conto_lungo() + 1)
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        On Error GoTo AggCont_err

        ' Adds one row for each GruppiCoge code that has non-null Dettagli and is not yet stored
        ' under the 'GruppiCoge' tag. Because of the Not exists test, a re-run adds only new codes
        ' and leaves existing Italiano text as it is.
        sql = "INSERT INTO dizionario ("
        sql = sql & vbCrLf & "  budgetitem"
        sql = sql & vbCrLf & " , Italiano"
        sql = sql & vbCrLf & " , NomeTabella "
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " Select "
        sql = sql & vbCrLf & " BudgetItem"
        sql = sql & vbCrLf & " , Dettagli"
        sql = sql & vbCrLf & " , 'GruppiCoge'"
        sql = sql & vbCrLf & " From GruppiCoge"
        sql = sql & vbCrLf & " Where "
        sql = sql & vbCrLf & " Not exists (Select BudgetItem  From dizionario D where BudgetItem=GruppiCoge.BudgetItem and Nometabella = 'GruppiCoge')"
        sql = sql & vbCrLf & " and not Dettagli IS NULL"
        cn.Execute(sql)
        ''''''''''''''''''''''''
        sql = "INSERT INTO dizionario ("
        sql = sql & vbCrLf & "  budgetitem"
        sql = sql & vbCrLf & " , Italiano"
        sql = sql & vbCrLf & " , NomeTabella "
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " Select "
        ' Stores the mastro-level prefix. GROUP BY keeps one row per (prefix, Gruppi) pair. With a
        ' prefix length of 2, codes 0101001 and 0102005 both give '01'. If two codes with the same
        ' prefix have different Gruppi values, both pairs are inserted.
        sql = sql & vbCrLf & " Left(BudgetItem," & LunghezzamastroSE & ")"
        sql = sql & vbCrLf & " , Gruppi"
        sql = sql & vbCrLf & " , 'GruppiCogeMastro'"
        sql = sql & vbCrLf & " From GruppiCoge"
        sql = sql & vbCrLf & " Where "
        sql = sql & vbCrLf & " Not exists (Select BudgetItem  From dizionario D where BudgetItem=Left(Gruppicoge.BudgetItem," & LunghezzamastroSE & ") and Nometabella = 'GruppiCogeMastro')"
        sql = sql & vbCrLf & " and not Gruppi IS NULL"
        sql = sql & vbCrLf & " GROUP BY"
        sql = sql & vbCrLf & " Left(BudgetItem," & LunghezzamastroSE & ")"
        sql = sql & vbCrLf & " , Gruppi"
        cn.Execute(sql)
        ''''''''''''''''''''''''
        sql = "INSERT INTO dizionario ("
        sql = sql & vbCrLf & "  budgetitem"
        sql = sql & vbCrLf & " , Italiano"
        sql = sql & vbCrLf & " , NomeTabella "
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " Select "
        ' Same as the mastro step, but at the longer prefix length, paired with Sottogruppi under
        ' the 'GruppiCogeSConto' tag.
        sql = sql & vbCrLf & " Left(BudgetItem," & LunghezzamastroSEconto & ")"
        sql = sql & vbCrLf & " , Sottogruppi"
        sql = sql & vbCrLf & " , 'GruppiCogeSConto'"
        sql = sql & vbCrLf & " From GruppiCoge"
        sql = sql & vbCrLf & " Where "
        sql = sql & vbCrLf & " Not exists (Select BudgetItem  From dizionario D where BudgetItem=Left(Gruppicoge.BudgetItem," & LunghezzamastroSEconto & ") and Nometabella = 'GruppiCogeSConto')"
        sql = sql & vbCrLf & " and not Sottogruppi IS NULL"
        sql = sql & vbCrLf & " GROUP BY"
        sql = sql & vbCrLf & " Left(BudgetItem," & LunghezzamastroSEconto & ")"
        sql = sql & vbCrLf & " , Sottogruppi"
        cn.Execute(sql)
        ''''''''''''''''''''''''''''''''''''''''''''''
        sql = "INSERT INTO dizionario ("
        sql = sql & vbCrLf & "  budgetitem"
        sql = sql & vbCrLf & " , Italiano"
        sql = sql & vbCrLf & " , NomeTabella "
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " Select "
        ' IdMacro goes into budgetitem here. The recordset loop at the end then copies it into id.
        sql = sql & vbCrLf & " IdMacro"
        sql = sql & vbCrLf & " , Natura"
        sql = sql & vbCrLf & " , 'macroconticoge'"
        sql = sql & vbCrLf & " From macroconticoge"
        sql = sql & vbCrLf & " Where "
        sql = sql & vbCrLf & " Not exists (Select BudgetItem  From dizionario D where BudgetItem=macroconticoge.idMacro and Nometabella = 'macroconticoge')"
        sql = sql & vbCrLf & " and not Natura IS NULL"
        cn.Execute(sql)
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        sql = "INSERT INTO dizionario ("
        sql = sql & vbCrLf & "  budgetitem"
        sql = sql & vbCrLf & " , Italiano"
        sql = sql & vbCrLf & " , NomeTabella "
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " Select "
        sql = sql & vbCrLf & " IdAreaBil"
        sql = sql & vbCrLf & " , Descrizione"
        sql = sql & vbCrLf & " , 'AreeBilanci'"
        sql = sql & vbCrLf & " From AreeBilanci"
        sql = sql & vbCrLf & " Where "
        sql = sql & vbCrLf & " Not exists (Select BudgetItem  From dizionario D where BudgetItem=AreeBilanci.IdAreaBil and Nometabella = 'AreeBilanci')"
        sql = sql & vbCrLf & " and not Descrizione IS NULL"
        cn.Execute(sql)
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        sql = "INSERT INTO dizionario ("
        sql = sql & vbCrLf & "  budgetitem"
        sql = sql & vbCrLf & " , Italiano"
        sql = sql & vbCrLf & " , NomeTabella "
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " Select "
        sql = sql & vbCrLf & " ContoReport"
        sql = sql & vbCrLf & " , NomeConto"
        sql = sql & vbCrLf & " , 'Conti'"
        sql = sql & vbCrLf & " From Conti"
        sql = sql & vbCrLf & " Where "
        ' The idProgetto filter sits outside the Not exists test, so only Conti rows of project
        ' 10000001 are inserted.
        sql = sql & vbCrLf & " Not exists (Select BudgetItem  From dizionario D where BudgetItem=Conti.Contoreport and Nometabella = 'Conti') and idProgetto = 10000001"
        sql = sql & vbCrLf & " and not NomeConto IS NULL"
        cn.Execute(sql)
        ''''''''''''''''''''''''
        sql = "INSERT INTO dizionario ("
        sql = sql & vbCrLf & " budgetitem  "
        sql = sql & vbCrLf & " , Italiano"
        sql = sql & vbCrLf & " , NomeTabella "
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " Select "
        sql = sql & vbCrLf & "  BudgetItem"
        sql = sql & vbCrLf & " , Titolo"
        sql = sql & vbCrLf & " , 'ContiTitoli'"
        sql = sql & vbCrLf & " From contiTitoli"
        sql = sql & vbCrLf & " Where "
        sql = sql & vbCrLf & " Not exists (Select BudgetItem  From dizionario D where BudgetItem=contiTitoli.BudgetItem and Nometabella = 'ContiTitoli' ) and idprogetto = 10000001"
        sql = sql & vbCrLf & " and not Titolo IS NULL"
        cn.Execute(sql)
        ''''''''''''''''''''''''
        sql = "DELETE FROM dizionario "
        sql = sql & vbCrLf & " Where "
        sql = sql & vbCrLf & " Not exists (Select BudgetItem  From GruppiCoge  D where BudgetItem=dizionario.BudgetItem) and Nometabella = 'GruppiCoge'"
        cn.Execute(sql)

        sql = "DELETE FROM dizionario "
        sql = sql & vbCrLf & " Where "
        ' A mastro row is kept as long as at least one GruppiCoge code starts with it.
        sql = sql & vbCrLf & " Not exists (Select Left(D.BudgetItem," & LunghezzamastroSE & ")  From Gruppicoge D where Dizionario.BudgetItem=Left(D.BudgetItem," & LunghezzamastroSE & "))  and Nometabella = 'GruppiCogeMastro'"
        cn.Execute(sql)

        sql = "DELETE FROM dizionario "
        sql = sql & vbCrLf & " Where "
        sql = sql & vbCrLf & " Not exists (Select Left(D.BudgetItem," & LunghezzamastroSEconto & ")  From Gruppicoge D where Dizionario.BudgetItem=Left(D.BudgetItem," & LunghezzamastroSEconto & ")) and Nometabella = 'GruppiCogeSConto'"
        cn.Execute(sql)

        sql = "DELETE FROM dizionario "
        sql = sql & vbCrLf & " Where "
        ' A 'Conti' row is also removed when its code exists only under a project other than
        ' 10000001.
        sql = sql & vbCrLf & " Not exists (Select Contoreport  From Conti  D where Contoreport=dizionario.BudgetItem  and idprogetto = 10000001) and Nometabella = 'Conti'"
        cn.Execute(sql)

        sql = "DELETE FROM dizionario "
        sql = sql & vbCrLf & " Where "
        sql = sql & vbCrLf & " Not exists (Select BudgetItem  From ContiTitoli D where BudgetItem=Dizionario.BudgetItem and idprogetto = 10000001)   and Nometabella = 'ContiTitoli'"
        cn.Execute(sql)
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        sql = "Update dizionario SET Id="
        sql = sql & vbCrLf & "(SELECT     IDAutonumber"
        sql = sql & vbCrLf & " From GruppiCogeRiclCee"
        sql = sql & vbCrLf & " Where (Conto = dbo.dizionario.Italiano))"
        sql = sql & vbCrLf & " WHERE (NomeTabella = N'BilCee')"
        cn.Execute(sql)
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        sql = "INSERT INTO dizionario ("
        sql = sql & vbCrLf & " ID "
        sql = sql & vbCrLf & " , Italiano "
        sql = sql & vbCrLf & " , NomeTabella "
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " Select "
        sql = sql & vbCrLf & "  IDAutonumber"
        sql = sql & vbCrLf & " , Conto"
        sql = sql & vbCrLf & " , 'BilCee'"
        sql = sql & vbCrLf & " From GruppiCogeRiclCee"
        sql = sql & vbCrLf & " Where "
        sql = sql & vbCrLf & " Not exists (Select ID  From dizionario D where id=GruppiCogeRiclCee.IDAutonumber  and Nometabella = 'BilCee')"
        sql = sql & vbCrLf & " and not Conto IS NULL"
        cn.Execute(sql)
        ''''''''''''''''''''''''''''''''''''''''''''''''
        sql = "DELETE FROM dizionario "
        sql = sql & vbCrLf & " Where "
        ' Runs after all the inserts above, so it also drops new rows of any tag whose text was an
        ' empty string. The IS NULL filters above only exclude nulls.
        sql = sql & vbCrLf & " Italiano  IS NULL or Italiano = ''"
        cn.Execute(sql)
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''



        sql = "INSERT INTO dizionario ("
        ' Inserted after the empty-text cleanup, so an 'OrdineBilancio' row with an empty Natura
        ' stays in the table.
        sql = sql & vbCrLf & "  ID"
        sql = sql & vbCrLf & " , Italiano"
        sql = sql & vbCrLf & " , NomeTabella "
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " Select "
        sql = sql & vbCrLf & " IdMacro"
        sql = sql & vbCrLf & " , Natura"
        sql = sql & vbCrLf & " , 'OrdineBilancio'"
        sql = sql & vbCrLf & " From OrdineBilancio"
        sql = sql & vbCrLf & " Where "
        sql = sql & vbCrLf & " Not exists (Select BudgetItem  From dizionario D where ID=OrdineBilancio.idMacro and Nometabella = 'OrdineBilancio')"
        sql = sql & vbCrLf & " and not Natura IS NULL"
        cn.Execute(sql)
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        With rrcd1
            ' The keyset cursor with pessimistic locking allows each row to be edited and saved in
            ' place. Every 'AreeBilanci' row gets its BudgetItem, with spaces trimmed, written
            ' into id. For example, ' 12 ' becomes '12'.
            sql = "select * from Dizionario where NomeTabella = 'AreeBilanci'"
            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            Do Until .EOF
                .Fields("id").Value = Trim(.Fields("BudgetItem").Value)
                .Update()
                .MoveNext()
            Loop
            .Close()
            ' Reuses the same recordset for the 'macroconticoge' rows. This only works because it
            ' was closed first.
            sql = "select * from Dizionario where NomeTabella = 'macroconticoge'"
            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            Do Until .EOF
                .Fields("id").Value = Trim(.Fields("BudgetItem").Value)
                .Update()
                .MoveNext()
            Loop
            .Close()
        End With
        ' Keeps the normal path from falling through into the error handler.
        Exit Sub
AggCont_err:
        MsgBox(Err.Description)
        ' Passes the last statement built, which is the one that failed when the error came from
        ' cn.Execute, to SalvaInTxtComando.
        SalvaInTxtComando(sql)
        ' Closes rrcd1 in case the failure happened while one of the two edit loops had it open.
        ChiudiRrcd1()
        Exit Sub
        Resume Next
    End Sub
    Private Sub ImportaRigheMe2018ConEuro()
        Dim f As Integer
        Dim i As Integer
        ''''''''''''''''
        GetExcel(NomeFile)
        FocusSheet("")
        On Error GoTo ImportaRighe2015_err
        ' Shows the Excel window while the rows are read.
        MyXl.Application.Visible = True
        f = 1
        i = 0
        On Error GoTo ImportaRighe2015_err

        ' The record source name ends with NomePc, so each machine writes to its own source.
        rrcd1.Open("ImportaDaXlsMe" & NomePc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' The row index is the shared VariabiliComuni.i rather than a local variable, so other
        ' code reading that variable sees the current sheet row.
        For VariabiliComuni.i = 2 To 100000
            MyXl.Application.Cells(VariabiliComuni.i, 1).select()
            ' In this variant a row counts as blank when column 3 is empty. The counter i is never
            ' reset on a filled row, so it totals all blank rows. The loop ends after the 51st
            ' blank row, wherever those rows fall.
            If IsNt(MyXl.Application.Cells(VariabiliComuni.i, 3).Value) Then
                i = i + 1
            Else
                ' A failing assignment or update stops the import through the handler.
                On Error GoTo ImportaRighe2015_err
                rrcd1.AddNew()
                With rrcd1
                    ' Zeros the id and amount fields first, so fields that are not filled from the
                    ' sheet are not left null. This variant also zeros dareE and avereE.
                    .Fields("idContatto").Value = 0
                    .Fields("idContattocp").Value = 0
                    .Fields("idconto").Value = 0
                    .Fields("IdContoCP").Value = 0
                    .Fields("IdValuta").Value = 0
                    .Fields("id").Value = 0
                    .Fields("idprogetto").Value = 0
                    .Fields("idsedecompetenza").Value = 0
                    .Fields("idsedeamm").Value = 0
                    .Fields("dare").Value = 0
                    .Fields("avere").Value = 0
                    .Fields("dareE").Value = 0
                    .Fields("avereE").Value = 0
                End With
                ''''''''''''''''''''''
                MyXl.Application.Cells(VariabiliComuni.i, 1).Select()
                f = 1

                ' Sheet column f goes to field ordinal f. Field 0 is never written from the sheet,
                ' so column 1 fills the second field. An empty cell keeps the default or the value
                ' the provider supplies.
                For f = 1 To 18
                    If Not IsNt(MyXl.Application.Cells(VariabiliComuni.i, f).value) Then
                        ' First turns a space followed by a non-breaking space into one space.
                        ' Then a single pass replaces double spaces. For example, four spaces
                        ' become two, not one.
                        Dim riga As String = Replace(MyXl.Application.Cells(VariabiliComuni.i, f).value, " " & ChrW(160), " ")
                        rrcd1.Fields(f).Value = Replace(riga, "  ", " ")
                    Else

                    End If
                Next
                ' Saves the new row before the next AddNew starts another one.
                Cn_rcd1Update(rrcd1)
            End If
            ' The blank-row limit is checked on every row, filled or not.
            If i > 50 Then
                Exit For
            End If
        Next

        ' On the normal path the recordset is closed here, by Close_rrcd, instead of by
        ' ChiudiRrcd1.
        Close_rrcd()
        ''''''''''''''''''''''''''''''''''''''''''''''''
        Exit Sub
ImportaRighe2015_err:
        MsgBox(Err.Description)
        ' Cancels a half-filled AddNew, for example when a field assignment failed, so that
        ' closing the recordset does not leave a pending row.
        ChiudiRrcd1()
        Exit Sub
        Resume Next
    End Sub
    ''' <summary>
    ''' Older layout of the import: 16 columns, blank test on column 1, no non-breaking-space
    ''' handling, and no dareE or avereE defaults.
    ''' </summary>
    Private Sub ImportaRigheMe2018()
        Dim f As Integer
        Dim i As Integer
        ''''''''''''''''
        GetExcel(NomeFile)
        FocusSheet("")
        On Error GoTo ImportaRighe2015_err
        MyXl.Application.Visible = True
        f = 1
        On Error GoTo ImportaRighe2015_err

        rrcd1.Open("ImportaDaXlsMe" & NomePc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        For VariabiliComuni.i = 2 To 100000
            ' i starts at zero, as Visual Basic initialises local integers. As in the Euro
            ' variant, it counts all blank rows, not only consecutive ones.
            If IsNt(MyXl.Application.Cells(VariabiliComuni.i, 1).Value) Then
                i = i + 1
            Else
                On Error GoTo ImportaRighe2015_err
                rrcd1.AddNew()
                With rrcd1
                    .Fields("idContatto").Value = 0
                    .Fields("idContattocp").Value = 0
                    .Fields("idconto").Value = 0
                    .Fields("IdContoCP").Value = 0
                    .Fields("IdValuta").Value = 0
                    .Fields("id").Value = 0
                    .Fields("idprogetto").Value = 0
                    .Fields("idsedecompetenza").Value = 0
                    .Fields("idsedeamm").Value = 0
                    .Fields("dare").Value = 0
                    .Fields("avere").Value = 0
                End With
                ''''''''''''''''''''''
                MyXl.Application.Cells(VariabiliComuni.i, 1).Select()
                f = 1

                For f = 1 To 16
                    If Not IsNt(MyXl.Application.Cells(VariabiliComuni.i, f).value) Then
                        ' Only one pass of double-space replacement is made, so runs of four or
                        ' more spaces are only halved.
                        rrcd1.Fields(f).Value = Replace(MyXl.Application.Cells(VariabiliComuni.i, f).value, "  ", " ")
                    Else

                    End If
                Next
                Cn_rcd1Update(rrcd1)
            End If
            If i > 50 Then
                Exit For
            End If
        Next

        Close_rrcd()
        ''''''''''''''''''''''''''''''''''''''''''''''''
        Exit Sub
ImportaRighe2015_err:
        MsgBox(Err.Description)
        ChiudiRrcd1()
        Exit Sub
        Resume Next
    End Sub

    ''' <summary>
    ''' Can be called from any handler whether or not Open ran. It does nothing when the recordset
    ''' is already closed.
    ''' </summary>
    Private Sub ChiudiRrcd1()
        ' State is a bit mask, which can combine open with executing or fetching, so the open bit
        ' is tested with And instead of an equality check.
        If (rrcd1.State And ObjectStateEnum.adStateOpen) <> 0 Then
            ' Drops an unsaved AddNew or edit first, so the pending row is not kept when the
            ' recordset closes.
            If rrcd1.EditMode <> EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
        End If
    End Sub
End Class
