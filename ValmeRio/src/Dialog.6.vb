' Rewrites reference data in the accounting database to English and tidies the Dizionario table,
' inside the Dialog form. Aggiorna_EN writes fixed English descriptions into lookup tables. It
' does most of this through SalvaValore, which edits one column of one existing row chosen by key,
' and does the rest by editing recordsets directly on OrdineBilancio, macroconticoge and
' areebilanci. All database work shares the connection cn and the fields sql, rrcd1 and rrcd4, so
' each recordset has to be closed before the next Open reuses it. On form load, Dialog_Load fills
' empty Italian texts in Dizionario from the English column, deletes rows still lacking one, and
' copies BudgetItem into id for two groups of rows.
Imports System.Math
Imports System.Management
Imports ADODB

Partial Friend Class Dialog
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Error handling differs by group: the first three groups of calls run with no handler, while
    ''' every later step runs under On Error GoTo Fine.
    ''' </summary>
    Private Sub Aggiorna_EN()


        ' No error handler is active yet, so an exception rethrown by SalvaValore ends Aggiorna_EN
        ' here and reaches its caller. Each call is independent, so keys out of order (98, 99, 97)
        ' are fine, and a key with no row is silently left alone.
        SalvaValore("IvaTipoTrattamento", "Descrizione", "Tipo", 1, "Total Invoice")
        SalvaValore("IvaTipoTrattamento", "Descrizione", "Tipo", 2, "I - Taxable")
        SalvaValore("IvaTipoTrattamento", "Descrizione", "Tipo", 3, "N - Non taxable")
        SalvaValore("IvaTipoTrattamento", "Descrizione", "Tipo", 4, "E - Exempted")
        SalvaValore("IvaTipoTrattamento", "Descrizione", "Tipo", 5, "Es- Excluded")
        SalvaValore("IvaTipoTrattamento", "Descrizione", "Tipo", 6, "F - Vat Non Ded.")
        SalvaValore("IvaTipoTrattamento", "Descrizione", "Tipo", 7, "P - Vat Partially Deduction")
        SalvaValore("IvaTipoTrattamento", "Descrizione", "Tipo", 98, "IVn - VAT Non Deduc.")
        SalvaValore("IvaTipoTrattamento", "Descrizione", "Tipo", 99, "IVA - VAT deducted")
        SalvaValore("IvaTipoTrattamento", "Descrizione", "Tipo", 97, "VAT - Ded.Perc.")

        ' The same pattern as above, on a table keyed by IdAutoNumber; keys that are skipped, such
        ' as 11 or 12, keep whatever text they already have.
        SalvaValore("IvaTrattamento", "Descrizione", "IdAutoNumber", 1, "Total Envoice")
        SalvaValore("IvaTrattamento", "Descrizione", "IdAutoNumber", 2, "I - Taxable 20%")
        SalvaValore("IvaTrattamento", "Descrizione", "IdAutoNumber", 3, "N - Non Taxable 8")
        SalvaValore("IvaTrattamento", "Descrizione", "IdAutoNumber", 4, "E - Exempted P.10")
        SalvaValore("IvaTrattamento", "Descrizione", "IdAutoNumber", 5, "Es- Excl. art.15")
        SalvaValore("IvaTrattamento", "Descrizione", "IdAutoNumber", 6, "Es- Excl. art.2")
        SalvaValore("IvaTrattamento", "Descrizione", "IdAutoNumber", 7, "F -Vat Non Ded. r. 20%")
        SalvaValore("IvaTrattamento", "Descrizione", "IdAutoNumber", 8, "N - Non Taxable 9")
        SalvaValore("IvaTrattamento", "Descrizione", "IdAutoNumber", 9, "Es- Excl. art.7")
        SalvaValore("IvaTrattamento", "Descrizione", "IdAutoNumber", 10, "IVA - VAT")
        SalvaValore("IvaTrattamento", "Descrizione", "IdAutoNumber", 13, "Es- Excl. art.10.12 c.2")
        SalvaValore("IvaTrattamento", "Descrizione", "IdAutoNumber", 15, "F - VAT Non Ded.  10%")
        SalvaValore("IvaTrattamento", "Descrizione", "IdAutoNumber", 16, "IVA - VAT Non Ded.")
        SalvaValore("IvaTrattamento", "Descrizione", "IdAutoNumber", 17, "IVA - VAT Ded.Parziale")
        SalvaValore("IvaTrattamento", "Descrizione", "IdAutoNumber", 18, "P - VAT 20 Deduction 50%")
        SalvaValore("IvaTrattamento", "Descrizione", "IdAutoNumber", 19, "F - Iva appl.dall'Editore")
        SalvaValore("IvaTrattamento", "Descrizione", "IdAutoNumber", 21, "I - Taxable 4%")

        '*******************************************************
        'Tabelle
        '*******************************************************
        SalvaValore("tabellacontiutili", "Description ", "ID", 1, "Opening Balance sheets")
        ' The field name carries a trailing space, which only adds whitespace before From in the
        ' built query, e.g. "select ID,Description   From tabellacontiutili where ID = 2", so the
        ' column is still found.
        SalvaValore("tabellacontiutili", "Description ", "ID", 2, "Closing Economic Accounts")
        SalvaValore("tabellacontiutili", "Description ", "ID", 3, "Profit Financial year (Income Statement)")
        SalvaValore("tabellacontiutili", "Description ", "ID", 4, "Profit Financial year (Finacial  Statement)")
        SalvaValore("tabellacontiutili", "Description ", "ID", 5, "Closing Balance Sheet Accounts")
        SalvaValore("tabellacontiutili", "Description ", "ID", 6, "Opening Warehouse (Profit and Loss Account)")
        SalvaValore("tabellacontiutili", "Description ", "ID", 7, "Loans for projects (Finacial  Account)")
        SalvaValore("tabellacontiutili", "Description ", "ID", 8, "Clients")
        SalvaValore("tabellacontiutili", "Description ", "ID", 9, "Suppliers")
        SalvaValore("tabellacontiutili", "Description ", "ID", 10, "Staff")
        SalvaValore("tabellacontiutili", "Description ", "ID", 11, "Collaborators")
        SalvaValore("tabellacontiutili", "Description ", "ID", 12, "Free account")
        SalvaValore("tabellacontiutili", "Description ", "ID", 13, "Cash/Safe")
        SalvaValore("tabellacontiutili", "Description ", "ID", 14, "Bank")
        SalvaValore("tabellacontiutili", "Description ", "ID", 15, "Banks liabilities")
        SalvaValore("tabellacontiutili", "Description ", "ID", 16, "Provisional account")
        SalvaValore("tabellacontiutili", "Description ", "ID", 17, "Rounding")
        SalvaValore("tabellacontiutili", "Description ", "ID", 18, "Revenues from currency exchange")
        SalvaValore("tabellacontiutili", "Description ", "ID", 19, "Loss from currency exchange")
        SalvaValore("tabellacontiutili", "Description ", "ID", 20, "Non eligible expenditures")
        SalvaValore("tabellacontiutili", "Description ", "ID", 21, "Losses  for Interest")
        SalvaValore("tabellacontiutili", "Description ", "ID", 22, "Expenditure for Bank accounts")
        SalvaValore("tabellacontiutili", "Description ", "ID", 23, "Cash charges")
        SalvaValore("tabellacontiutili", "Description ", "ID", 24, "charges Past Due")
        SalvaValore("tabellacontiutili", "Description ", "ID", 25, "Interest Expense C / C")
        SalvaValore("tabellacontiutili", "Description ", "ID", 26, "Fund Risks losses on  Changes")
        SalvaValore("tabellacontiutili", "Description ", "ID", 27, "Credits for revenues from Curr. changes")
        SalvaValore("tabellacontiutili", "Description ", "ID", 28, "Contingent - Loss for change difference")
        SalvaValore("tabellacontiutili", "Description ", "ID", 29, "Contingent - Active for change difference")
        SalvaValore("tabellacontiutili", "Description ", "ID", 30, "Debts for  Withholding Tax")
        SalvaValore("tabellacontiutili", "Description ", "ID", 31, "Donations Received C / Economic")
        SalvaValore("tabellacontiutili", "Description ", "ID", 32, "Own Quote from donations received")
        SalvaValore("tabellacontiutili", "Description ", "ID", 33, "Taxes C / Economic")
        SalvaValore("tabellacontiutili", "Description ", "ID", 34, "Taxes -  Debits")
        SalvaValore("tabellacontiutili", "Description ", "ID", 35, "Withholding Tax on site")

        ' From here on, any runtime error jumps to Fine, whose Resume Next continues at the
        ' statement after the failing one. A failed call or recordset step is therefore skipped,
        ' and everything after it still runs.
        On Error GoTo Fine

        ' The rows for this table are written only under the handler, so if the table or a row
        ' update fails, only that single call is lost.
        SalvaValore("TabellaContiUtiliTransfersHq", "Description ", "ID", 1, "Funds allocated to projects")
        SalvaValore("TabellaContiUtiliTransfersHq", "Description ", "ID", 2, "Funds for projects - Funds received")
        SalvaValore("TabellaContiUtiliTransfersHq", "Description ", "ID", 3, "Credit reports presented - Donor")
        SalvaValore("TabellaContiUtiliTransfersHq", "Description ", "ID", 4, "Revenues Contribution Donor ")
        SalvaValore("TabellaContiUtiliTransfersHq", "Description ", "ID", 5, "Projects - Loans or expenses advanced")
        SalvaValore("TabellaContiUtiliTransfersHq", "Description ", "ID", 6, "Projects - Due  for expenses anticipated")
        SalvaValore("TabellaContiUtiliTransfersHq", "Description ", "ID", 7, "Funds for projects - loan to projects")
        SalvaValore("TabellaContiUtiliTransfersHq", "Description ", "ID", 8, "Credit reports submitted Own Quote")
        SalvaValore("TabellaContiUtiliTransfersHq", "Description ", "ID", 9, "Credit reports presented Quote from others")
        SalvaValore("TabellaContiUtiliTransfersHq", "Description ", "ID", 10, "Closing -Transitory Account  (Economic)")
        SalvaValore("TabellaContiUtiliTransfersHq", "Description ", "ID", 11, "xx")
        SalvaValore("TabellaContiUtiliTransfersHq", "Description ", "ID", 12, "Revenues Own contribution ")
        SalvaValore("TabellaContiUtiliTransfersHq", "Description ", "ID", 13, "Revenues contribution Other Partners")
        SalvaValore("TabellaContiUtiliTransfersHq", "Description ", "ID", 14, "Advances to expatriates")
        SalvaValore("TabellaContiUtiliTransfersHq", "Description ", "ID", 15, "Revenues Own contribution - non cash")
        SalvaValore("TabellaContiUtiliTransfersHq", "Description ", "ID", 16, "Funds for Projects - Partner Contribution ")
        SalvaValore("TabellaContiUtiliTransfersHq", "Description ", "ID", 17, "Revenues Partner Contribution")
        SalvaValore("TabellaContiUtiliTransfersHq", "Description ", "ID", 18, "Revenues for activities by project")
        SalvaValore("TabellaContiUtiliTransfersHq", "Description ", "ID", 19, "xx")
        SalvaValore("TabellaContiUtiliTransfersHq", "Description ", "ID", 20, "Recovery of expenses from projects")
        SalvaValore("TabellaContiUtiliTransfersHq", "Description ", "ID", 21, "Debts V / Donor - Tranche received")
        SalvaValore("TabellaContiUtiliTransfersHq", "Description ", "ID", 22, "Advances to projects")
        SalvaValore("TabellaContiUtiliTransfersHq", "Description ", "ID", 23, "Funds for Projects - Donor Contribution")
        SalvaValore("TabellaContiUtiliTransfersHq", "Description ", "ID", 24, "Funds for Projects - Own Contribution")
        SalvaValore("TabellaContiUtiliTransfersHq", "Description ", "ID", 25, "Funds for Projects - Contribution Other Partners")
        SalvaValore("TabellaContiUtiliTransfersHq", "Description ", "ID", 26, "Funds for Projects - Contribution from Private Donor")
        SalvaValore("TabellaContiUtiliTransfersHq", "Description ", "ID", 27, "Advances to expatriates")

        SalvaValore("TabellaContiUtiliTransfersHq", "Description ", "ID", 28, "Funds for projects - Sending from site to site")

        SalvaValore("TabellaContiUtiliTransfersHq", "Description ", "ID", 29, "Funds for projects - Reception on site from headquarters")
        SalvaValore("TabellaContiUtiliTransfersHq", "Description ", "ID", 30, "Funds for own projects - Payables to Beneficiaries for Humanitarian Support")


        SalvaValore("TabellaContiUtiliTransfersHq", "Description ", "ID", 31, "Funds for own projects - credits for losses Humanitarian Support")
        SalvaValore("TabellaContiUtiliTransfersHq", "Description ", "ID", 32, "Funds for projects - Transfers from site to site")
        SalvaValore("TabellaContiUtiliTransfersHq", "Description ", "ID", 33, "Debts V / Donor - C / intake Proceeds Donor (A)")
        SalvaValore("TabellaContiUtiliTransfersHq", "Description ", "ID", 34, "Debts V / Donor - C / intake Proceeds Donor (D)")
        SalvaValore("TabellaContiUtiliTransfersHq", "Description ", "ID", 35, "Debts V / Donor - C / Cash Donor contributionson Site (A)")

        '***************************************************************
        '***************************************************************
        rrcd1.Open("select * from OrdineBilancio where Idmacro = 1", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' Only an existing row is updated; when no row has this Idmacro, nothing is inserted. The
        ' same rule holds for all six keys here and for macroconticoge below.
        If Not rrcd1.EOF Then
            rrcd1!natura = "Active"
            rrcd1.Update()
        End If
        ' Closing after each block is required because rrcd1 is reopened straight away, and an ADO
        ' recordset cannot be opened while it is still open.
        rrcd1.Close()

        rrcd1.Open("select * from OrdineBilancio where Idmacro = 2", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd1.EOF Then
            rrcd1!natura = "Passive"
            rrcd1.Update()
        End If
        rrcd1.Close()

        rrcd1.Open("select * from OrdineBilancio where Idmacro = 3", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd1.EOF Then
            rrcd1!natura = "Incomes"
            rrcd1.Update()
        End If
        rrcd1.Close()

        rrcd1.Open("select * from OrdineBilancio where Idmacro = 4", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd1.EOF Then
            rrcd1!natura = "Expenditures"
            rrcd1.Update()
        End If
        rrcd1.Close()

        rrcd1.Open("select * from OrdineBilancio where Idmacro = 5", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd1.EOF Then
            rrcd1!natura = "Memory Accounts"
            rrcd1.Update()
        End If
        rrcd1.Close()

        ' Key 6 follows the same update-only rule as keys 1 to 5.
        rrcd1.Open("select * from OrdineBilancio where Idmacro =6", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd1.EOF Then
            rrcd1!natura = "Memeory Account For Closing/Opening Bal"
            rrcd1.Update()
        End If
        rrcd1.Close()


        '***************************************************************
        '***************************************************************



        rrcd1.Open("select * from macroconticoge where Idmacro = 1", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' This repeats the six natura texts of OrdineBilancio on macroconticoge, again only for
        ' rows that already exist.
        If Not rrcd1.EOF Then
            rrcd1!natura = "Active"
            rrcd1.Update()
        End If
        rrcd1.Close()

        rrcd1.Open("select * from macroconticoge where Idmacro = 2", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd1.EOF Then
            rrcd1!natura = "Passive"
            rrcd1.Update()
        End If
        rrcd1.Close()

        rrcd1.Open("select * from macroconticoge where Idmacro = 3", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd1.EOF Then
            rrcd1!natura = "Incomes"
            rrcd1.Update()
        End If
        rrcd1.Close()

        rrcd1.Open("select * from macroconticoge where Idmacro = 4", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd1.EOF Then
            rrcd1!natura = "Expenditures"
            rrcd1.Update()
        End If
        rrcd1.Close()

        rrcd1.Open("select * from macroconticoge where Idmacro = 5", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd1.EOF Then
            rrcd1!natura = "Memory Accounts"
            rrcd1.Update()
        End If
        rrcd1.Close()

        rrcd1.Open("select * from macroconticoge where Idmacro =6", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd1.EOF Then
            rrcd1!natura = "Memeory Account For Closing/Opening Bal"
            rrcd1.Update()
        End If
        rrcd1.Close()




        '*************************************************
        '*************************************************
        rrcd1.Open("select * from areebilanci where IdAreaBil = 0", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' Unlike the blocks above, a missing area is created here: AddNew starts a new row and
        ' gives it the key. The description and Update below then apply to the new row or the
        ' existing one alike, so keys 0 to 5 end up present unless a step fails and is skipped.
        If rrcd1.EOF Then
            rrcd1.AddNew()
            rrcd1("idareabil").Value = 0
        End If
        ' This line runs on both paths, so an existing area 0 gets its text replaced instead of a
        ' duplicate row being added.
        rrcd1("descrizione").Value = "Financial accounts"
        rrcd1.Update()
        rrcd1.Close()

        rrcd1.Open("select * from areebilanci where IdAreaBil = 1", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd1.EOF Then
            rrcd1.AddNew()
            rrcd1("idareabil").Value = 1
        End If
        rrcd1("descrizione").Value = "Core Activities"
        rrcd1.Update()
        rrcd1.Close()

        rrcd1.Open("select * from areebilanci where IdAreaBil = 2", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd1.EOF Then
            rrcd1.AddNew()
            rrcd1("idareabil").Value = 2
        End If
        rrcd1("descrizione").Value = "Fund Raising"
        rrcd1.Update()
        rrcd1.Close()

        rrcd1.Open("select * from areebilanci where IdAreaBil = 3", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd1.EOF Then
            rrcd1.AddNew()
            rrcd1("idareabil").Value = 3
        End If
        rrcd1("descrizione").Value = "Other activities"
        rrcd1.Update()
        rrcd1.Close()

        rrcd1.Open("select * from areebilanci where IdAreaBil = 4", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd1.EOF Then
            rrcd1.AddNew()
            rrcd1("idareabil").Value = 4
        End If
        rrcd1("descrizione").Value = "Financial and Other Revenues/Losses"
        rrcd1.Update()
        rrcd1.Close()

        rrcd1.Open("select * from areebilanci where IdAreaBil = 5", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd1.EOF Then
            rrcd1.AddNew()
            rrcd1("idareabil").Value = 5
        End If
        rrcd1("descrizione").Value = "General Expenditures"
        rrcd1.Update()
        rrcd1.Close()


        ' Area 6 is deleted when present, which leaves only keys 0 to 5 set by the blocks above.
        rrcd1.Open("select * from areebilanci where IdAreaBil = 6", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd1.EOF Then
            rrcd1.Delete(AffectEnum.adAffectCurrent)
        End If
        rrcd1.Close()

        ' Exit Sub stops the normal path from falling into Fine, where Resume Next with no active
        ' error would itself raise an error.
        Exit Sub
Fine:
        Resume Next

    End Sub

    ''' <summary>
    ''' Sets column Campo to NewVal on the row of Tabella where Chiave equals ValChiave, using the
    ''' shared recordset rrcd4. A missing row changes nothing, and a failed write cancels the edit,
    ''' closes the recordset and rethrows to the caller.
    ''' </summary>
    Public Sub SalvaValore(ByVal Tabella As String, ByVal Campo As String, ByVal Chiave As String, ByVal ValChiave As Double, ByVal NewVal As String)

        ' rs refers to the form's rrcd4 rather than a new recordset, so every path below closes it
        ' before returning, or the next call's Open would meet an open recordset.
        Dim rs As Recordset = rrcd4
        ' Trace for SalvaValore("IvaTrattamento", "Descrizione", "IdAutoNumber", 2, "I - Taxable
        ' 20%"): the query becomes "select IdAutoNumber,Descrizione  From IvaTrattamento where
        ' IdAutoNumber = 2". The names are joined in as given, so they must be valid column and
        ' table names.
        sql = "select "
        sql = sql & Chiave & ","
        sql = sql & Campo & " "
        sql = sql & " From "
        sql = sql & Tabella
        sql = sql & " where "
        sql = sql & Chiave & " = "
        ' ValChiave is a Double appended with &, so it enters the SQL as text; whole numbers like
        ' 2 appear as "2", with no decimal part.
        sql = sql & ValChiave
        ' The keyset cursor with pessimistic locking gives an updatable recordset, so the field
        ' can be changed in place and saved with Update.
        rs.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' When no row matches, nothing is written and no row is inserted; execution skips to the
        ' Close below.
        If Not rs.EOF Then
            Try
                ' Index 1 is the Campo column, because the select lists Chiave first at index 0.
                rs.Fields(1).Value = NewVal
                rs.Update()
            Catch
                ' A pending edit is cancelled only if one exists, and the recordset is closed so
                ' rrcd4 can be reused. Throw then passes the original exception on to the caller.
                If rs.EditMode <> EditModeEnum.adEditNone Then rs.CancelUpdate()
                rs.Close()
                Throw
            End Try
        End If
        rs.Close()
        ' Only the local reference is cleared; the rrcd4 field still holds the now closed
        ' recordset for later calls.
        rs = Nothing

    End Sub

    ''' <summary>
    ''' Cleans up Dizionario when the form opens; it runs independently of Aggiorna_EN.
    ''' </summary>
    Private Sub Dialog_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Every failing statement in this handler is skipped silently, so the Err.Number checks
        ' below are the only place a failed Open is noticed.
        On Error Resume Next

        ' The > '' test treats a value as non-empty. Italiano takes the English text wherever
        ' English exists and Italiano is empty or null.
        sql = "update Dizionario set Italiano = Inglese "
        sql = sql & vbCrLf & " WHERE Inglese > '' "
        sql = sql & vbCrLf & " AND (NOT Italiano > ''  or Italiano IS NULL)"

        cn.Execute(sql)

        ' This must follow the copy above. Otherwise rows that had only an English text would have
        ' an empty Italiano and be deleted. Rows are kept only when Italiano compares greater than
        ' '0' as a string.
        sql = "DELETE FROM Dizionario where Italiano is null or not Italiano > '0'"
        cn.Execute(sql)

        Dim RIT As Recordset
        ' RIT and rrcd1 are the same recordset object, so opening rrcd1 below is what fills RIT.
        RIT = rrcd1

        sql = "select * from Dizionario where NomeTabella = 'AreeBilanci'"
        ' Clearing Err first makes Err.Number reflect only this Open and not the earlier SQL
        ' statements.
        Err.Clear()
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' When the Open failed, the loop is skipped, since RIT would have no rows to walk.
        If Err.Number = 0 Then
            Do Until RIT.EOF
                ' Each row's id gets its BudgetItem with outer spaces removed, e.g. " 12 " becomes
                ' "12", and Update saves the row before MoveNext.
                RIT.Fields("id").Value = Trim(RIT.Fields("BudgetItem").Value)
                RIT.Update()
                RIT.MoveNext()
            Loop
        End If
        ' Close runs whether or not the Open worked; if the recordset is not open, the resulting
        ' error is ignored under Resume Next. Either way rrcd1 is ready for the next Open.
        RIT.Close()

        ' This is the same id-from-BudgetItem pass for the rows tagged macroconticoge.
        sql = "select * from Dizionario where NomeTabella = 'macroconticoge'"
        Err.Clear()
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If Err.Number = 0 Then
            Do Until RIT.EOF
                RIT.Fields("id").Value = Trim(RIT.Fields("BudgetItem").Value)
                RIT.Update()
                RIT.MoveNext()
            Loop
        End If
        RIT.Close()

        ' This clears only the local alias; rrcd1 itself remains the form's recordset.
        RIT = Nothing

    End Sub


End Class
