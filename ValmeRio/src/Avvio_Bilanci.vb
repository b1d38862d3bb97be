' Lets the user open the budget-item, chart-of-accounts, donor and balance-view forms, and builds
' a balance cube with a summary table from the double-entry postings. Command4_Click runs four
' passes in order. It first loads cubiBitem with per-account totals for project 10000001. It then
' folds the totals of projects numbered above 10000001 into each project's own summary account.
' Next it derives livello0 and Livello1 keys for every cubiBitem row. Last, it writes detail and
' subtotal rows to tmpbilancioriassunto. Scomponi_Chiave writes gruppo fields onto the row open in
' rrcd1 and Carica_array reads them back from rrcd0, sharing F, i and s with the caller.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic

''' <summary>
''' The instance fields below are working state for the cube build; the totals keep their values
''' between runs except where the code sets them back to zero.
''' </summary>
Friend Class Avvio_Bilanci
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' After Scomponi_Chiave, F is the number of dots in the key, which is the index of its last
	''' segment; after Carica_array, it is the index of the last gruppo field read. Command4_Click
	''' reads it right after Carica_array to size the level keys.
	''' </summary>
	Dim F As Double
	''' <summary>
	''' Loop counter shared by every method here, so calling a helper from inside a loop over i
	''' would overwrite it.
	''' </summary>
	Dim i As Double
	Dim idchiave As String
	Dim arrayString(15) As String
	''' <summary>
	''' 1-based start position of each key segment: s(0) is 0 and s(n) is the position just after
	''' the n-th dot, so "RGO.1.2" gives s(1)=5 and s(2)=7.
	''' </summary>
	Dim s(15) As Double
	''' <summary>
	''' Holds gruppo1 to gruppo12 of the current rrcd0 row at indices 0 to 11, with "" where a field
	''' was skipped.
	''' </summary>
	Dim arrayGruppo() As String
	''' <summary>
	''' ProgressivoEuro and progressivoValuta sum the current Livello1 group, TotaleEuro sums the
	''' current livello0 group, and GranTotaleEuro sums the current gruppo1 group.
	''' </summary>
	Dim ProgressivoEuro As Decimal
	Dim TotaleEuro As Decimal
	Dim progressivoValuta As Decimal
	Dim GranTotaleEuro As Decimal
	''' <summary>
	''' Progress runs on a 0 to 10000 scale: Passi is the share of one row and Passo_attuale is the
	''' running position.
	''' </summary>
	Dim Passi As Decimal
	Dim Passo_attuale As Decimal
	
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		' Each button opens its form through TreatForms and only hides this one, so FormClosed and
		' its Back_Form call do not run.
		TreatForms.LoadForm("preparabilancioBI",True)
		Me.Hide()
	End Sub
	
	Private Sub Command12_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command12.Click
		TreatForms.LoadForm("preparabilancioMSC",True)
		Me.Hide()
	End Sub
	
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		TreatForms.LoadForm("preparabilancioDonor",True)
		Me.Hide()
	End Sub
	
	Private Sub Command26_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command26.Click
		' The AppStarting cursor shows only while the view form is being loaded.
		Cursor = System.Windows.Forms.Cursors.AppStarting
		TreatForms.LoadForm("Avvio_Visualizzazioni_Bilancio",True)
		Me.Hide()
		Cursor = System.Windows.Forms.Cursors.Default
	End Sub

    ''' <summary>
    ''' Rebuilds cubiBitem and tmpbilancioriassunto from scratch in four passes that each depend on
    ''' the one before, driving ProgressBar1 from each query's row count.
    ''' </summary>
    Private Sub Command4_Click()
        ' Clearing both tables first means the additions in the second pass and the appends in the
        ' fourth start from empty tables.
        EseguiSqlComm("delete from cubiBitem")
        EseguiSqlComm("delete from tmpbilancioriassunto")
        ' Net totals (deposits minus withdrawals, in currency and in euro) per account, contact,
        ' currency, reporting project and branch; the HAVING clause keeps only accounts of project
        ' 10000001.
        TblInput = "SELECT  partitadoppia.IDConto, partitadoppia.IDContatto, partitadoppia.IdValuta, partitadoppia.idprogettorendiconto,"
        TblInput = TblInput & " partitadoppia.IdSedeCompetenza , conti.idchiave, conti.IdMastro, conti.idprogetto, conti.idtipoconto, conti.nomeconto,"
        TblInput = TblInput & " SUM(partitadoppia.ImportoDepositi - partitadoppia.ImportoPrelievi) AS ImportoValuta,"
        TblInput = TblInput & " SUM(partitadoppia.eurodepositi - partitadoppia.europrelievi) As ImportoEuro"
        TblInput = TblInput & " FROM partitadoppia LEFT OUTER JOIN"
        TblInput = TblInput & " conti ON partitadoppia.IdConto =  conti.IDConto"
        TblInput = TblInput & " GROUP BY partitadoppia.IDConto, partitadoppia.IDContatto, partitadoppia.IdValuta, partitadoppia.idprogettorendiconto,"
        TblInput = TblInput & " partitadoppia.IdSedeCompetenza , conti.idchiave, conti.IdMastro, conti.idprogetto, conti.idtipoconto, conti.nomeconto"
        TblInput = TblInput & " having conti.idprogetto = 10000001  "
        ' A keyset cursor lets MoveLast give a usable RecordCount for the step size.
        rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ProgressBar1.Visible = True
        If rrcd0.EOF = False Then
            rrcd0.MoveLast()
            ' With 400 groups, Passi is 10000 / 400 = 25 per row.
            Passi = 10000 / rrcd0.RecordCount
            Passo_attuale = Passi
            ProgressBar1.Value = Passi
            rrcd0.MoveFirst()
        End If
        While rrcd0.EOF = False
            TblInput = " select * from cubiBitem  "
            TblInput = TblInput & " where idconto = " & rrcd0.Fields("idconto").Value
            TblInput = TblInput & " and  idValuta = " & rrcd0.Fields("IdValuta").Value
            TblInput = TblInput & " and  idprogetto = " & rrcd0.Fields("idprogetto").Value
            TblInput = TblInput & " and  idprogettorendiconto = " & rrcd0.Fields("idProgettoRendiconto").Value
            ' A null branch is matched as 1 and a null contact as 0 when looking for an existing
            ' cube row.
            If IsNt(rrcd0.Fields("idsedecompetenza").Value) = False Then
                TblInput = TblInput & " and  idsedecompetenza = " & rrcd0.Fields("idsedecompetenza").Value
            Else
                TblInput = TblInput & " and  idsedecompetenza = 1"
            End If
            If IsNt(rrcd0.Fields("idContatto").Value) = False Then
                TblInput = TblInput & " and  idContatto = " & rrcd0.Fields("idContatto").Value
            Else
                TblInput = TblInput & " and  idContatto = 0"
            End If
            rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' Find-or-add: the first matching cube row is reused, otherwise a new row is started.
            If rrcd1.EOF = True Then
                rrcd1.AddNew()
            Else
                rrcd1.MoveFirst()
            End If
            rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
            If IsNt(rrcd0.Fields("idContatto").Value) = False Then
                rrcd1.Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
            Else
                rrcd1.Fields("idContatto").Value = 0
            End If
            rrcd1.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
            rrcd1.Fields("idProgettoRendiconto").Value = rrcd0.Fields("idProgettoRendiconto").Value
            If IsNt(rrcd0.Fields("idsedecompetenza").Value) = False Then
                rrcd1.Fields("idsedecompetenza").Value = rrcd0.Fields("idsedecompetenza").Value
            Else
                ' When the posting has no branch, the row stores the branch that Sede_progetto
                ' returns for the reporting project.
                C_SedeCompetenza = Sede_progetto(rrcd0.Fields("idProgettoRendiconto").Value)
                rrcd1.Fields("idsedecompetenza").Value = C_SedeCompetenza
            End If
            rrcd1.Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
            rrcd1.Fields("idchiave").Value = rrcd0.Fields("idchiave").Value
            rrcd1.Fields("nomeconto").Value = rrcd0.Fields("nomeconto").Value
            rrcd1.Fields("IdTipoConto").Value = rrcd0.Fields("IdTipoConto").Value
            rrcd1.Fields("Idmastro").Value = rrcd0.Fields("Idmastro").Value
            ' New rows have null amounts; they are set to zero before the totals are written.
            If IsNt(rrcd1.Fields("ParzialeConto").Value) Then
                rrcd1.Fields("ParzialeConto").Value = 0
            End If
            If IsNt(rrcd1.Fields("parzialeeuroConto").Value) Then
                rrcd1.Fields("parzialeeuroConto").Value = 0
            End If
            ' In this pass the amounts are assigned, so a matched row takes the latest group's
            ' totals.
            rrcd1.Fields("ParzialeConto").Value = rrcd0.Fields("ImportoValuta").Value
            rrcd1.Fields("parzialeeuroConto").Value = rrcd0.Fields("ImportoEuro").Value
            ' Scomponi_Chiave fills gruppo1 onwards on the rrcd1 row, so it must run before
            ' Update.
            Scomponi_Chiave(rrcd0.Fields("idchiave").Value)
            rrcd1.Update()
            Passo_attuale = Passo_attuale + Passi
            ' The position starts at one step and adds one per row, so 400 rows at 25 would reach
            ' 10025; the clamp holds it at 10000.
            If Passo_attuale > 10000 Then Passo_attuale = 10000
            ProgressBar1.Value = Passo_attuale
            rrcd1.Close()
            rrcd0.MoveNext()
        End While
        rrcd0.Close()
        TblInput = "SELECT  partitadoppia.IDConto, partitadoppia.IDContatto, partitadoppia.IdValuta, partitadoppia.idprogettorendiconto,"
        TblInput = TblInput & " partitadoppia.IdSedeCompetenza , conti.idchiave, conti.IdMastro, conti.idprogetto, conti.idtipoconto, conti.nomeconto,"
        TblInput = TblInput & " SUM(partitadoppia.ImportoDepositi - partitadoppia.ImportoPrelievi) AS ImportoValuta,"
        TblInput = TblInput & " SUM(partitadoppia.eurodepositi - partitadoppia.europrelievi) As ImportoEuro"
        TblInput = TblInput & " FROM         partitadoppia LEFT OUTER JOIN"
        TblInput = TblInput & " conti ON partitadoppia.IdConto =  conti.IDConto"
        TblInput = TblInput & " GROUP BY partitadoppia.IDConto, partitadoppia.IDContatto, partitadoppia.IdValuta, partitadoppia.idprogettorendiconto,"
        TblInput = TblInput & " partitadoppia.IdSedeCompetenza , conti.idchiave, conti.IdMastro, conti.idprogetto, conti.idtipoconto, conti.nomeconto"
        ' Same grouping as the first query, now for every project numbered above 10000001.
        TblInput = TblInput & " having conti.idprogetto > 10000001  "
        rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd0.EOF = False Then
            rrcd0.MoveLast()
            Passi = 10000 / rrcd0.RecordCount
            Passo_attuale = Passi
            ProgressBar1.Value = Passi
            rrcd0.MoveFirst()
        End If
        While rrcd0.EOF = False
            ' The project's chiuso flag picks the summary branch and its titolobreve becomes the
            ' row's account name.
            TblInput = "select chiuso,titolobreve from progetti where id = " & rrcd0.Fields("idprogetto").Value
            rrcd2.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            rrcd2.MoveFirst()
            ' An open project (chiuso = 0) goes under "RGO.1.2.", any other value under "RGO.2.";
            ' project 10000005 open gives "RGO.1.2.10000005".
            If rrcd2.Fields("chiuso").Value = 0 Then
                idchiave = "RGO.1.2." & rrcd0.Fields("idprogetto").Value
            Else
                idchiave = "RGO.2." & rrcd0.Fields("idprogetto").Value
            End If
            TblInput = " select * from conti "
            ' The summary account is the one whose key is the project key plus ".0", for example
            ' "RGO.1.2.10000005.0".
            TblInput = TblInput & " where idchiave = '" & idchiave & ".0'"
            rrcd3.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            rrcd3.MoveFirst()
            ' The cube row is looked up by the summary account rather than by the posting's own
            ' account, and without a contact filter, so all accounts and contacts of a project
            ' meet on one row per currency, reporting project and branch.
            TblInput = " select * from cubiBitem "
            TblInput = TblInput & " where idconto = " & rrcd3.Fields("idconto").Value
            TblInput = TblInput & " and  idValuta = " & rrcd0.Fields("IdValuta").Value
            TblInput = TblInput & " and  idprogetto = " & rrcd0.Fields("idprogetto").Value
            TblInput = TblInput & " and  idprogettorendiconto = " & rrcd0.Fields("idProgettoRendiconto").Value
            If IsNt(rrcd0.Fields("idsedecompetenza").Value) = False Then
                TblInput = TblInput & " and  idsedecompetenza = " & rrcd0.Fields("idsedecompetenza").Value
            Else
                C_SedeCompetenza = Sede_progetto(rrcd0.Fields("idProgettoRendiconto").Value)
                TblInput = TblInput & " and  idsedecompetenza = " & C_SedeCompetenza
            End If
            rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd1.EOF Then
                rrcd1.AddNew()
            Else
                rrcd1.MoveFirst()
            End If
            rrcd1.Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
            rrcd1.Fields("idconto").Value = rrcd3.Fields("idconto").Value
            ' The contact is always 0 here because the row gathers every contact of the project.
            rrcd1.Fields("idContatto").Value = 0
            rrcd1.Fields("nomeconto").Value = rrcd2.Fields("titolobreve").Value
            rrcd1.Fields("IdTipoConto").Value = rrcd3.Fields("IdTipoConto").Value
            rrcd1.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
            rrcd1.Fields("idProgettoRendiconto").Value = rrcd0.Fields("idProgettoRendiconto").Value
            If IsNt(rrcd0.Fields("idsedecompetenza").Value) = False Then
                rrcd1.Fields("idsedecompetenza").Value = rrcd0.Fields("idsedecompetenza").Value
            Else
                C_SedeCompetenza = Sede_progetto(rrcd0.Fields("idProgettoRendiconto").Value)
                rrcd1.Fields("idsedecompetenza").Value = C_SedeCompetenza
            End If
            rrcd1.Fields("idchiave").Value = rrcd3.Fields("idchiave").Value
            rrcd1.Fields("Idmastro").Value = rrcd0.Fields("Idmastro").Value
            If IsNt(rrcd1.Fields("ParzialeConto").Value) Then
                rrcd1.Fields("ParzialeConto").Value = 0
            End If
            If IsNt(rrcd1.Fields("parzialeeuroConto").Value) Then
                rrcd1.Fields("parzialeeuroConto").Value = 0
            End If
            ' Amounts are added because several groups land on the same row: groups of 100 and -30
            ' euro leave 70.
            rrcd1.Fields("ParzialeConto").Value = rrcd1.Fields("ParzialeConto").Value + rrcd0.Fields("ImportoValuta").Value
            rrcd1.Fields("parzialeeuroConto").Value = rrcd1.Fields("parzialeeuroConto").Value + rrcd0.Fields("ImportoEuro").Value
            ' Splitting "RGO.1.2.10000005.0" gives gruppo1 to gruppo5 = RGO, 1, 2, 10000005, 0.
            Scomponi_Chiave(CStr(rrcd3.Fields("idchiave").Value))
            rrcd1.Update()
            Passo_attuale = Passo_attuale + Passi
            If Passo_attuale > 10000 Then Passo_attuale = 10000
            ProgressBar1.Value = Passo_attuale
            ' All three inner recordsets are closed each time through, so they can be reopened for
            ' the next group.
            rrcd3.Close()
            rrcd1.Close()
            rrcd2.Close()
            rrcd0.MoveNext()
        End While
        rrcd0.Close()
        ' Third pass: compute two level keys for each cube row from its stored gruppo fields.
        TblInput = "select * from cubibItem order by idchiave"
        rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd0.EOF = True Then
        Else
            ' The step size Passi is still the one computed for the second query.
            Passo_attuale = 0
            While rrcd0.EOF = False
                ' Carica_array loads the gruppo fields into arrayGruppo and sets F from the
                ' current rrcd0 row.
                Carica_array()
                ' For "A.B.C.D" (F = 3), livello0 becomes "A.B" and Livello1 becomes "A.B.C":
                ' livello0 drops the last two segments and Livello1 drops the last one.
                If IsNt(arrayGruppo(0)) = False Then
                    rrcd0.Fields("livello0").Value = Trim(arrayGruppo(0))
                    rrcd0.Fields("Livello1").Value = Trim(arrayGruppo(0))
                End If
                ' Appends segments 1 to F-2 to both keys; the loop does nothing when F is below 3.
                For i = 1 To F - 2
                    If IsNt(arrayGruppo(i)) = False Then
                        rrcd0.Fields("livello0").Value = rrcd0.Fields("livello0").Value & "." & Trim(arrayGruppo(i))
                        rrcd0.Fields("Livello1").Value = rrcd0.Fields("Livello1").Value & "." & Trim(arrayGruppo(i))
                    End If
                Next
                ' Only Livello1 gets segment F-1.
                For i = F - 1 To F - 1
                    If IsNt(arrayGruppo(i)) = False Then
                        rrcd0.Fields("Livello1").Value = rrcd0.Fields("Livello1").Value & "." & Trim(arrayGruppo(i))
                    End If
                Next
                ' With three segments (F = 2), the loop above adds nothing, so livello0 takes
                ' segment 1 here and both keys become "A.B".
                If F = 2 Then
                    rrcd0.Fields("livello0").Value = rrcd0.Fields("livello0").Value & "." & Trim(arrayGruppo(1))
                End If
                ' Each key ends in ".z", so a subtotal key built from it later sorts after detail
                ' keys whose next segment sorts before "z".
                rrcd0.Fields("livello0").Value = rrcd0.Fields("livello0").Value & ".z"
                rrcd0.Fields("Livello1").Value = rrcd0.Fields("Livello1").Value & ".z"
                rrcd0.Update()
                Passo_attuale = Passo_attuale + Passi
                If Passo_attuale > 10000 Then Passo_attuale = 10000
                ProgressBar1.Value = Passo_attuale
                rrcd0.MoveNext()
            End While
            ' rrcd1 is opened on the whole table so rows can be appended to it.
            rrcd1.Open("tmpbilancioriassunto", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' Reopening reads the rows in idchiave order with the level keys just written.
            rrcd0.Close()
            TblInput = "select * from cubibItem order by idchiave"
            rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            rrcd0.MoveFirst()
            ' Seeding the three break keys from the first row keeps that row from writing empty
            ' subtotals.
            Dim gruppo1 As String = rrcd0.Fields("gruppo1").Value
            Dim livello0 As String = rrcd0.Fields("livello0").Value
            Dim Livello1 As String = rrcd0.Fields("Livello1").Value
            Passo_attuale = 0
            ' This is a control break over rows ordered by idchiave. When a level key changes, a
            ' subtotal row for the previous key is written before the current detail row. The
            ' Livello1 break does not reset TotaleEuro, so the livello0 break writes the total of
            ' its whole group.
            While rrcd0.EOF = False
                ' Breaks are tested innermost first, so a Livello1 subtotal is written before the
                ' livello0 and gruppo1 subtotals that close at the same row.
                If rrcd0.Fields("Livello1").Value <> Livello1 Then
                    rrcd1.AddNew()
                    ' The ".zzz" suffix gives each subtotal row a key of its own derived from the
                    ' group key.
                    rrcd1.Fields("idchiave").Value = Livello1 & ".zzz"
                    rrcd1.Fields("ProgressivoEuroMastro").Value = TotaleEuro
                    rrcd1.Fields("ProgressivoConto").Value = progressivoValuta
                    rrcd1.Fields("ProgressivoEuroConto").Value = ProgressivoEuro
                    rrcd1.Update()
                    progressivoValuta = 0
                    ProgressivoEuro = 0
                    Livello1 = rrcd0.Fields("Livello1").Value
                End If
                If rrcd0.Fields("livello0").Value <> livello0 Then
                    rrcd1.AddNew()
                    rrcd1.Fields("idchiave").Value = livello0 & ".zzz"
                    rrcd1.Fields("ProgressivoEuroMastro").Value = TotaleEuro
                    rrcd1.Update()
                    TotaleEuro = 0
                    livello0 = rrcd0.Fields("livello0").Value
                End If
                If rrcd0.Fields("gruppo1").Value <> gruppo1 Then
                    rrcd1.AddNew()
                    rrcd1.Fields("idchiave").Value = gruppo1 & ".zzz"
                    rrcd1.Fields("ProgressivoEuroMastro").Value = GranTotaleEuro
                    rrcd1.Update()
                    GranTotaleEuro = 0
                    gruppo1 = rrcd0.Fields("gruppo1").Value
                End If
                ' Each cube row is copied as a detail row and its amounts are added to all four
                ' running totals.
                rrcd1.AddNew()
                rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                rrcd1.Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
                rrcd1.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                rrcd1.Fields("idProgettoRendiconto").Value = rrcd0.Fields("idProgettoRendiconto").Value
                rrcd1.Fields("idsedecompetenza").Value = rrcd0.Fields("idsedecompetenza").Value
                rrcd1.Fields("nomeconto").Value = rrcd0.Fields("nomeconto").Value
                rrcd1.Fields("IdTipoConto").Value = rrcd0.Fields("IdTipoConto").Value
                rrcd1.Fields("idchiave").Value = rrcd0.Fields("idchiave").Value
                rrcd1.Fields("ParzialeConto").Value = rrcd0.Fields("ParzialeConto").Value
                rrcd1.Fields("parzialeeuroConto").Value = rrcd0.Fields("parzialeeuroConto").Value
                progressivoValuta = progressivoValuta + rrcd0.Fields("ParzialeConto").Value
                ProgressivoEuro = ProgressivoEuro + rrcd0.Fields("parzialeeuroConto").Value
                TotaleEuro = TotaleEuro + rrcd0.Fields("parzialeeuroConto").Value
                GranTotaleEuro = GranTotaleEuro + rrcd0.Fields("parzialeeuroConto").Value
                rrcd1.Update()
                Passo_attuale = Passo_attuale + Passi
                If Passo_attuale > 10000 Then Passo_attuale = 10000
                ProgressBar1.Value = Passo_attuale
                rrcd0.MoveNext()
            End While
            ' After the last row, the open groups are closed in the same inner-to-outer order, and
            ' every total is left at zero for the next run.
            rrcd1.AddNew()
            rrcd1.Fields("idchiave").Value = Livello1 & ".zzz"
            rrcd1.Fields("ProgressivoEuroMastro").Value = TotaleEuro
            rrcd1.Fields("ProgressivoConto").Value = progressivoValuta
            rrcd1.Fields("ProgressivoEuroConto").Value = ProgressivoEuro
            rrcd1.Update()
            progressivoValuta = 0
            ProgressivoEuro = 0
            rrcd1.AddNew()
            rrcd1.Fields("idchiave").Value = livello0 & ".zzz"
            rrcd1.Fields("ProgressivoEuroMastro").Value = TotaleEuro
            rrcd1.Update()
            TotaleEuro = 0
            rrcd1.AddNew()
            rrcd1.Fields("idchiave").Value = gruppo1 & ".zzz"
            rrcd1.Fields("ProgressivoEuroMastro").Value = GranTotaleEuro
            rrcd1.Update()
            GranTotaleEuro = 0
        End If
        ' Restores the cursor and hides the progress bar once all passes are done.
        Cursor = System.Windows.Forms.Cursors.Default
        ProgressBar1.Visible = False
        Close_rrcd()
    End Sub
	''' <summary>
	''' Reads gruppo1 to gruppo12 of the current rrcd0 row into arrayGruppo and leaves F at the
	''' index of the last field read, assuming the fields are filled from gruppo1 with no gaps.
	''' </summary>
	Private Sub Carica_array()
		' Errors are skipped, so a field that cannot be read leaves its slot empty and F
		' unchanged.
		On Error Resume Next
		
		' Resizing to 13 slots and blanking them removes values left from the previous row.
		ReDim arrayGruppo(12)
		For i = 0 To 12
			arrayGruppo(i) = ""
		Next 
		
		' F is reset only when gruppo1 is present; each later field present adds one.
		If IsNt(rrcd0.Fields("gruppo1").Value) = False Then
			arrayGruppo(0) = rrcd0.Fields("gruppo1").Value
			F = 0
		End If
		If IsNt(rrcd0.Fields("gruppo2").Value) = False Then
			arrayGruppo(1) = rrcd0.Fields("gruppo2").Value
			F = F + 1
		End If
		If IsNt(rrcd0.Fields("gruppo3").Value) = False Then
			arrayGruppo(2) = rrcd0.Fields("gruppo3").Value
			F = F + 1
		End If
		If IsNt(rrcd0.Fields("gruppo4").Value) = False Then
			arrayGruppo(3) = rrcd0.Fields("gruppo4").Value
			F = F + 1
		End If
		If IsNt(rrcd0.Fields("gruppo5").Value) = False Then
			arrayGruppo(4) = rrcd0.Fields("gruppo5").Value
			F = F + 1
		End If
		If IsNt(rrcd0.Fields("gruppo6").Value) = False Then
			arrayGruppo(5) = rrcd0.Fields("gruppo6").Value
			F = F + 1
		End If
		If IsNt(rrcd0.Fields("gruppo7").Value) = False Then
			arrayGruppo(6) = rrcd0.Fields("gruppo7").Value
			F = F + 1
		End If
		If IsNt(rrcd0.Fields("gruppo8").Value) = False Then
			arrayGruppo(7) = rrcd0.Fields("gruppo8").Value
			F = F + 1
		End If
		If IsNt(rrcd0.Fields("gruppo9").Value) = False Then
			arrayGruppo(8) = rrcd0.Fields("gruppo9").Value
			F = F + 1
		End If
		If IsNt(rrcd0.Fields("gruppo10").Value) = False Then
			arrayGruppo(9) = rrcd0.Fields("gruppo10").Value
			F = F + 1
		End If
		If IsNt(rrcd0.Fields("gruppo11").Value) = False Then
			arrayGruppo(10) = rrcd0.Fields("gruppo11").Value
			F = F + 1
		End If
		If IsNt(rrcd0.Fields("gruppo12").Value) = False Then
			arrayGruppo(11) = rrcd0.Fields("gruppo12").Value
			F = F + 1
		End If
	End Sub

    ''' <summary>
    ''' Splits a dotted key into segments and writes them to gruppo1 onwards of the row open in
    ''' rrcd1; at most 12 segments are written.
    ''' </summary>
    Private Sub Scomponi_Chiave(ByRef idchiave As String)
        ' Positions are reset first so values from the previous key cannot leak into this one.
        F = 0
        For i = 0 To 14
            s(i) = 0
        Next i
        ' The scan stops before the last character, so a trailing dot does not start a new
        ' segment.
        For i = 1 To Len(idchiave) - 1
            If Mid(idchiave, i, 1) = "." Then
                F = F + 1
                s(F) = i + 1
            End If
        Next i
        ' Segment i runs from s(i) to the character before the next dot; the last segment runs to
        ' the end of the key.
        For i = 0 To F
            Select Case i
                Case 0
                    ' The first segment's length is s(1) - 2: in "RGO.1", s(1) = 5, which gives
                    ' the 3 characters "RGO".
                    rrcd1.Fields("gruppo1").Value = Trim(Mid(idchiave, 1, s(i + 1) - s(i) - 2))
                Case 1
                    If i < F Then
                        ' A middle segment has length s(i+1) - s(i) - 1: in "RGO.1.2", s(1) = 5
                        ' and s(2) = 7 give "1".
                        rrcd1.Fields("gruppo2").Value = Trim(Mid(idchiave, s(i), s(i + 1) - s(i) - 1))
                    Else
                        ' Passing the whole key length as the count makes Mid return everything
                        ' from s(i) to the end.
                        rrcd1.Fields("gruppo2").Value = Trim(Mid(idchiave, s(i), Len(idchiave)))
                    End If
                Case 2
                    If i < F Then
                        rrcd1.Fields("gruppo3").Value = Trim(Mid(idchiave, s(i), s(i + 1) - s(i) - 1))
                    Else
                        rrcd1.Fields("gruppo3").Value = Trim(Mid(idchiave, s(i), Len(idchiave)))
                    End If
                Case 3
                    If i < F Then
                        rrcd1.Fields("gruppo4").Value = Trim(Mid(idchiave, s(i), s(i + 1) - s(i) - 1))
                    Else
                        rrcd1.Fields("gruppo4").Value = Trim(Mid(idchiave, s(i), Len(idchiave)))
                    End If
                Case 4
                    If i < F Then
                        rrcd1.Fields("gruppo5").Value = Trim(Mid(idchiave, s(i), s(i + 1) - s(i) - 1))
                    Else
                        rrcd1.Fields("gruppo5").Value = Trim(Mid(idchiave, s(i), Len(idchiave)))
                    End If
                Case 5
                    If i < F Then
                        rrcd1.Fields("gruppo6").Value = Trim(Mid(idchiave, s(i), s(i + 1) - s(i) - 1))
                    Else
                        rrcd1.Fields("gruppo6").Value = Trim(Mid(idchiave, s(i), Len(idchiave)))
                    End If
                Case 6
                    If i < F Then
                        rrcd1.Fields("gruppo7").Value = Trim(Mid(idchiave, s(i), s(i + 1) - s(i) - 1))
                    Else
                        rrcd1.Fields("gruppo7").Value = Trim(Mid(idchiave, s(i), Len(idchiave)))
                    End If
                Case 7
                    If i < F Then
                        rrcd1.Fields("gruppo8").Value = Trim(Mid(idchiave, s(i), s(i + 1) - s(i) - 1))
                    Else
                        rrcd1.Fields("gruppo8").Value = Trim(Mid(idchiave, s(i), Len(idchiave)))
                    End If
                Case 8
                    If i < F Then
                        rrcd1.Fields("gruppo9").Value = Trim(Mid(idchiave, s(i), s(i + 1) - s(i) - 1))
                    Else
                        rrcd1.Fields("gruppo9").Value = Trim(Mid(idchiave, s(i), Len(idchiave)))
                    End If
                Case 9
                    If i < F Then
                        rrcd1.Fields("gruppo10").Value = Trim(Mid(idchiave, s(i), s(i + 1) - s(i) - 1))
                    Else
                        rrcd1.Fields("gruppo10").Value = Trim(Mid(idchiave, s(i), Len(idchiave)))
                    End If
                Case 10
                    If i < F Then
                        rrcd1.Fields("gruppo11").Value = Trim(Mid(idchiave, s(i), s(i + 1) - s(i) - 1))
                    Else
                        rrcd1.Fields("gruppo11").Value = Trim(Mid(idchiave, s(i), Len(idchiave)))
                    End If
                Case 11
                    If i < F Then
                        rrcd1.Fields("gruppo12").Value = Trim(Mid(idchiave, s(i), s(i + 1) - s(i) - 1))
                    Else
                        rrcd1.Fields("gruppo12").Value = Trim(Mid(idchiave, s(i), Len(idchiave)))
                    End If
            End Select
        Next i
    End Sub

    ''' <summary>
    ''' Every close of this form, by Command3 or otherwise, calls TreatForms.Back_Form.
    ''' </summary>
    Private Sub Avvio_Bilanci_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        TreatForms.Back_Form()
    End Sub
	
	Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
		Me.Close()
	End Sub
	
	''' <summary>
	''' Captions are set before the error handler is switched on, since the translation routine has
	''' its own.
	''' </summary>
	Private Sub Avvio_Bilanci_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		TraduciFormAvvio_Bilanci()
		
		On Error Resume Next
		
		Dim cn As ADODB.Connection
		cn = New ADODB.Connection
		
	End Sub
	
	''' <summary>
	''' Sets the captions of the four buttons and the label from Id_LinguaClient.
	''' </summary>
	Private Sub TraduciFormAvvio_Bilanci()
		' Skipping errors lets the remaining captions be set even if one assignment fails.
		On Error Resume Next
		
		Select Case Id_LinguaClient
			Case "EN"
				Command1.Text = "Budget Items"
				Command12.Text = "Chart of Accounts"
				Command2.Text = "Donor"
				Command26.Text = "View Trial B.s"
				Label21.Text = "Compute Trial Bal."
			Case "ES"
				Command1.Text = "Artículos presupuestarios"
				Command12.Text = "Catálogo de cuentas"
				Command2.Text = "Donante"
				Command26.Text = "Vistas Financiera"
				Label21.Text = "Calcular Balance"
			Case "PO"
				Command1.Text = "Itens de orçamento"
				Command12.Text = "Plano de Contas"
				Command2.Text = "Doador"
				Command26.Text = "Visualizações Financeiro"
				Label21.Text = "Prepare Balanço"
			Case "FR"
				Command1.Text = "Postes budgétaires"
				Command12.Text = "Plan comptable"
				Command2.Text = "Donateur"
				Command26.Text = "Vues Balance"
				Label21.Text = "Préparer le Bilan"
			' Any code other than EN, ES, PO or FR gets the Italian captions.
			Case Else
				Command1.Text = "Budget Items"
				Command12.Text = "Piano dei Conti"
				Command2.Text = "Donor"
				Command26.Text = "Visualizzazioni Bilanci"
				Label21.Text = "Prepara bilancio"
		End Select
	End Sub
End Class
