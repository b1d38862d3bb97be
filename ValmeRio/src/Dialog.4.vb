' Copies translated labels from the dizionario table into the chart-of-accounts tables. French is
' loaded by set-based SQL updates, and Italian and English by walking dizionario one row at a
' time. The French path first removes duplicate dictionary rows so each correlated subquery
' returns one value. It then runs a series of UPDATEs on the shared connection cn, and its error
' handler reports and logs any failing statement before carrying on. The row loaders share
' recordsets rrcd0 (the dictionary) and rrcd1 (one target row) and move ProgressBar1 in proportion
' to the dictionary size.
Option Strict Off
Option Explicit On

Partial Friend Class Dialog
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Both row-by-row loaders drive this bar, and neither ever sets Value above Maximum.
	''' </summary>
	Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar

    ''' <summary>
    ''' Loads French labels after the user confirms. Each UPDATE writes only where the dictionary
    ''' has a non-null French text, so rows without a translation keep their current label.
    ''' </summary>
    Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click
		
        Dim NumCol As Long
        Dim NumColSottoconto As Long
		

        If MsgBox("Vuoi caricare la traduzione in francese?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
        ' Key lengths for prefix matching: NumCol is the length of the mastro part of a
        ' BudgetItem, and NumColSottoconto adds the conto length plus one. For example, 2 and 3
        ' give a 6-character sottoconto key, so BudgetItem "0102030405" matches mastro "01" and
        ' sottoconto "010203".
        NumCol = Mastro_lungo()
        NumColSottoconto = NumCol + Conto_lungo() + 1
        ' From here on, any failing statement jumps to erroreUpdate, which logs it and resumes at
        ' the next statement. One bad UPDATE therefore does not stop the ones after it.
        On Error GoTo erroreUpdate
        Close_rrcd()
        ' For every NomeTabella/budgetItem pair with more than one non-null Italiano, this deletes
        ' the extra dictionary rows and keeps the one with the lowest IdAutoNumber. The budgetItem
        ' subqueries below then find at most one row per key.
        sql = "delete FROM  dizionario"
        sql = sql & " WHERE ((SELECT  COUNT(Italiano) AS Expr1"
        sql = sql & "        FROM  dizionario AS D"
        sql = sql & "       WHERE   (NomeTabella = Dizionario.nomeTabella) AND (budgetitem = Dizionario.budgetItem)) > 1)"
        sql = sql & " AND (IdAutoNumber > (SELECT MIN(D2.IdAutoNumber) FROM dizionario AS D2"
        sql = sql & "       WHERE   (D2.NomeTabella = Dizionario.nomeTabella) AND (D2.budgetitem = Dizionario.budgetItem)))"
        cn.Execute(sql)
        'Gruppo gruppicoge
        sql = " UPDATE GruppiCoge SET dettagli = (Select  Left(Francese,50) from Dizionario where Nometabella = 'GruppiCoge' and BudgetItem = GruppiCoge.budgetItem)"
        ' The same subquery is repeated in WHERE so that a missing or null French text leaves
        ' dettagli untouched instead of setting it to NULL.
        sql = sql & " WHERE NOT (Select  Left(Francese,50) from Dizionario where Nometabella = 'GruppiCoge' and BudgetItem = GruppiCoge.budgetItem) IS NULL"
        cn.Execute(sql)

        'Mastro gruppicogemastro
        sql = " UPDATE GruppiCoge SET Gruppi = (Select  Left(Francese,50) from Dizionario where Nometabella = 'GruppiCogeMastro' and budgetItem = Left(Gruppicoge.BudgetItem," & NumCol & ") )"
        sql = sql & " WHERE NOT (Select  Left(Francese,50) from Dizionario where Nometabella = 'GruppiCogeMastro' and budgetItem = Left(Gruppicoge.BudgetItem," & NumCol & ") ) IS NULL"
        cn.Execute(sql)
        'Sottoconto gruppicogeSconto
        sql = " UPDATE GruppiCoge SET Sottogruppi = (Select  Left(Francese,50) from Dizionario where Nometabella = 'GruppiCogeSConto' and budgetItem =  Left(Gruppicoge.BudgetItem," & NumColSottoconto & "))"
        sql = sql & " WHERE NOT (Select  Left(Francese,50) from Dizionario where Nometabella = 'GruppiCogeSConto' and budgetItem = Left(Gruppicoge.BudgetItem," & NumColSottoconto & ") ) IS NULL"
        cn.Execute(sql)

        'Conto
        sql = " UPDATE conti SET NomeConto = (Select  Left(Francese,50) from Dizionario where Nometabella = 'Conti' and BudgetItem = Conti.ContoReport)"
        sql = sql & " WHERE NOT (Select  Left(Francese,50) from Dizionario where Nometabella = 'Conti' and BudgetItem = Conti.ContoReport) IS NULL"
        cn.Execute(sql)
        'Titolo sottoconto
        sql = " UPDATE contiTitoli SET Titolo = (Select  Left(Francese,50) from Dizionario where Nometabella = 'ContiTitoli' and BudgetItem = ContiTitoli.budgetItem)"
        sql = sql & " WHERE NOT (Select  Left(Francese,50) from Dizionario where Nometabella = 'ContiTitoli' and BudgetItem = ContiTitoli.budgetItem) IS NULL"
        cn.Execute(sql)

        'Reclassificazioni CEE
        sql = " UPDATE GruppiCogeRiclCee SET  Conto= (Select Max(Francese) from Dizionario where Nometabella = 'BilCee' and Id = GruppiCogeRiclCee.IdAutonumber)"
        sql = sql & " WHERE NOT (Select Max(Francese) from Dizionario where Nometabella = 'BilCee' and Id = GruppiCogeRiclCee.IdAutonumber) IS NULL"
        cn.Execute(sql)
        'macroNatura
        sql = " UPDATE macroconticoge SET  Natura= (Select  Left(Francese,50) from Dizionario where Nometabella = 'macroconticoge' and Id = macroconticoge.IdMacro)"
        sql = sql & " WHERE NOT (Select  Left(Francese,50) from Dizionario where Nometabella = 'macroconticoge' and ID = macroconticoge.IdMacro) IS NULL"
        cn.Execute(sql)
        'Riclassificazioni personalizzate
        sql = " UPDATE AreeBilanci SET  Descrizione= (Select  Left(Francese,50) from Dizionario where Nometabella = 'AreeBilanci' and ID = AreeBilanci.IdAreaBil)"
        sql = sql & " WHERE NOT (Select  Left(Francese,50) from Dizionario where Nometabella = 'AreeBilanci' and ID = AreeBilanci.IdAreaBil) IS NULL"
        cn.Execute(sql)
        'Voci di bilancio
        sql = " UPDATE OrdineBilancio SET  Natura= (Select  Left(Francese,50) from Dizionario where Nometabella = 'OrdineBilancio' and ID = OrdineBilancio.idMacro)"
        sql = sql & " WHERE NOT (Select  Left(Francese,50) from Dizionario where Nometabella = 'OrdineBilancio' and ID = OrdineBilancio.idMacro) IS NULL"
        cn.Execute(sql)

        Exit Sub

' Shows the error, saves the failing SQL text through SalvaInTxtComando, then resumes with the
' statement after the one that failed.
erroreUpdate:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next

    End Sub
	
    ''' <summary>
    ''' Only shows a notice message and calls Close_rrcd; no data is loaded.
    ''' </summary>
    Private Sub Command7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command7.Click

        MsgBox("Es wird bald zur verfuegung kommen!")
        Close_rrcd()

    End Sub

    Private Sub Dialog_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Errors raised while returning through Back_Form are ignored, so closing the form never
        ' shows an error.
        On Error Resume Next
        Back_Form()
    End Sub
    ''' <summary>
    ''' Writes Italiano texts to their target tables one dictionary row at a time. There is no error
    ''' handler, so a failed open or update propagates to the caller.
    ''' </summary>
    Private Sub CaricaContiItaliano()
        Dim Incremento As Double
        Dim Quanti As Decimal

        Incremento = 0
        Quanti = 0

        ' Opens the whole dizionario table on the shared rrcd0.
        rrcd0.Open("dizionario", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)

        If rrcd0.EOF = False Then
            ' Moves to the last record before reading RecordCount, then back to the first. The
            ' step is Maximum divided by the row count, e.g. Maximum 100 and 400 rows give 0.25
            ' per row. An empty table leaves the step at 0 and skips the loop.
            rrcd0.MoveLast()
            Incremento = CDbl(ProgressBar1.Maximum / rrcd0.RecordCount)
            rrcd0.MoveFirst()
        End If

        While rrcd0.EOF = False
            ' Rows for which IsNt reports true on Italiano are skipped, but they still advance the
            ' progress bar.
            If IsNt(rrcd0.Fields("Italiano").Value) = True Then GoTo prossimo
            'tipointervento

            sql = "select"
            sql = sql & vbCrLf & " * from "

            ' Like with a pattern that has no *, ? or # behaves as an exact comparison. The
            ' underscore in "tipi_di_conto" is not a wildcard in Visual Basic, so NomeTabella
            ' values in any other case still match after LCase.
            If LCase(rrcd0.Fields("NomeTabella").Value) Like "gruppicoge" Then
                sql = sql & vbCrLf & " gruppicoge"
                sql = sql & vbCrLf & " where "
                sql = sql & vbCrLf & " idgruppo  = " & CLng(rrcd0.Fields("id").Value)

                With rrcd1
                    ' rrcd1 is opened, updated at most once and closed for each entry, so it is
                    ' free to reopen on the next iteration. If the id is not found, nothing is
                    ' written.
                    .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    If .EOF = False Then
                        ' Group details are cut to 50 characters, while account names and account
                        ' types below are cut to 100.
                        .Fields("dettagli").Value = Strings.Left(rrcd0.Fields("Italiano").Value, 50)
                        .Update()
                    End If

                    .Close()

                End With
            Else
                If LCase(rrcd0.Fields("NomeTabella").Value) Like "conti" Then
                    sql = sql & vbCrLf & " conti"
                    sql = sql & vbCrLf & " where "
                    sql = sql & vbCrLf & " idconto  = " & CLng(rrcd0.Fields("id").Value)

                    With rrcd1
                        .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                        If .EOF = False Then
                            .Fields("nomeconto").Value = Strings.Left(rrcd0.Fields("Italiano").Value, 100)
                            .Update()
                        End If

                        .Close()

                    End With
                Else
                    If LCase(rrcd0.Fields("NomeTabella").Value) Like "tipi_di_conto" Then
                        sql = sql & vbCrLf & " tipi_di_conto"
                        sql = sql & vbCrLf & " where "
                        sql = sql & vbCrLf & " IDTipoConto  = " & CLng(rrcd0.Fields("id").Value)

                        With rrcd1
                            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                            If .EOF = False Then
                                .Fields("tipoconto").Value = Strings.Left(rrcd0.Fields("Italiano").Value, 100)
                                .Update()
                            End If

                            .Close()

                        End With
                    End If

                End If
            End If
prossimo:
            ' Quanti grows only while it stays below Maximum, so rounding up over many small steps
            ' can never push Value past Maximum and raise an error.
            If CDec(Quanti) + Incremento < ProgressBar1.Maximum Then Quanti = CDec(Quanti) + Incremento
            ProgressBar1.Value = CInt(Quanti)
            rrcd0.MoveNext()
        End While
        Incremento = 0
        Quanti = 0
    End Sub
    ''' <summary>
    ''' Same loop as CaricaContiItaliano, but it reads the Inglese column, so the same three tables
    ''' get English texts with the same truncation lengths.
    ''' </summary>
    Private Sub CaricaContiInglese()
        Dim Incremento As Double
        Dim Quanti As Decimal

        Incremento = 0
        Quanti = 0

        rrcd0.Open("dizionario", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)

        If rrcd0.EOF = False Then
            rrcd0.MoveLast()
            Incremento = CDbl(ProgressBar1.Maximum / rrcd0.RecordCount)
            rrcd0.MoveFirst()
        End If

        While rrcd0.EOF = False
            ' The skip test applies to Inglese here; rows without an English text keep their
            ' current label.
            If IsNt(rrcd0.Fields("Inglese").Value) = True Then GoTo prossimo
            'tipointervento

            sql = "select"
            sql = sql & vbCrLf & " * from "

            If LCase(rrcd0.Fields("NomeTabella").Value) Like "gruppicoge" Then
                sql = sql & vbCrLf & " gruppicoge"
                sql = sql & vbCrLf & " where "
                sql = sql & vbCrLf & " idgruppo  = " & CLng(rrcd0.Fields("id").Value)

                With rrcd1
                    ' The pessimistic lock holds the target row only for the short time between
                    ' this open and the close below.
                    .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    If .EOF = False Then
                        .Fields("dettagli").Value = Strings.Left(rrcd0.Fields("Inglese").Value, 50)
                        .Update()
                    End If

                    .Close()

                End With
            Else
                If LCase(rrcd0.Fields("NomeTabella").Value) Like "conti" Then
                    sql = sql & vbCrLf & " conti"
                    sql = sql & vbCrLf & " where "
                    sql = sql & vbCrLf & " idconto  = " & CLng(rrcd0.Fields("id").Value)

                    With rrcd1
                        .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                        If .EOF = False Then
                            .Fields("nomeconto").Value = Strings.Left(rrcd0.Fields("Inglese").Value, 100)
                            .Update()
                        End If

                        .Close()

                    End With
                Else
                    If LCase(rrcd0.Fields("NomeTabella").Value) Like "tipi_di_conto" Then
                        sql = sql & vbCrLf & " tipi_di_conto"
                        sql = sql & vbCrLf & " where "
                        sql = sql & vbCrLf & " IDTipoConto  = " & CLng(rrcd0.Fields("id").Value)

                        With rrcd1
                            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                            If .EOF = False Then
                                .Fields("tipoconto").Value = Strings.Left(rrcd0.Fields("Inglese").Value, 100)
                                .Update()
                            End If

                            .Close()

                        End With
                    End If

                End If
            End If
prossimo:
            ' Same capped progress step as in the Italian loader.
            If CDec(Quanti) + Incremento < ProgressBar1.Maximum Then Quanti = CDec(Quanti) + Incremento
            ProgressBar1.Value = CInt(Quanti)
            rrcd0.MoveNext()
        End While
        Incremento = 0
        Quanti = 0
    End Sub
End Class
