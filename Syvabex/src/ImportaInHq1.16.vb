' Copies the local-charge payroll rows of each state from the synchronisation database, opened on
' CnS with StringaSynchro, into the database reached through cn. First it builds the list of
' states in the shared arrInd/NumInd pair. Then, for each state, it deletes that state's rows on
' cn and writes back up to five of the newest source rows, matched by ComodoAutoNumberSede, while
' the ImportaParziale progress bar advances. A synchronisation record naming DbOut is written only
' after every state is done.
Option Strict Off
Option Explicit On

Partial Module ImportaInHq1

    Public Sub Import_BustePagaLocoLocalCharges(ByRef DbOut As String, ByRef DbSource As String)
        Dim MaxPerctLocale As Double
        Dim PasPerctLocale As Double
        If Identificasede.V_vellalor = True Then
            'se vellalor non faccio nulla, per ora
            Exit Sub
        End If

        On Error GoTo ERRORE
        NumInd = 0
        ReDim arrInd(0)
        CnS.Open(StringaSynchro)

        Ssql = "select idStato from BustePagaLocoLocalCharges "
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & "  idstato > 1"
        Ssql = Ssql & vbCrLf & " group by idStato "

        rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        NumInd = 0
        ' The first state found fills slot 0. With no stored state above 1, slot 0 takes the
        ' current site's state from elencosedi, so the loop over states always runs at least once.
        If rrcd0.EOF = False Then
            arrInd(0) = rrcd0.Fields("IdStato").Value
        Else
            arrInd(0) = CaricaValore("elencosedi", "idstato", "idsede", VariabiliComuni.Id_sede)
        End If
        ' Slot 0 already holds this row, so the cursor skips it before appending the rest; e.g.
        ' states 2, 5, 7 give arrInd = {2, 5, 7} and NumInd = 2.
        If rrcd0.EOF = False Then rrcd0.MoveNext()
        Do While rrcd0.EOF = False
            NumInd = NumInd + 1
            ReDim Preserve arrInd(NumInd)
            arrInd(NumInd) = rrcd0.Fields("IdStato").Value
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        CnS.Close()
        For PS = 0 To NumInd
            Dim RifStat As Double = arrInd(PS)
            Err.Clear()

            Ssql = ""
            CnS.Open(StringaSynchro)

            'qui per gestire derore errore importa in sql tabella locale
            'se errore la cancelliamo e reimportiamo dal sistema
            Ssql = Ssql & vbCrLf & "delete from BustePagaLocoLocalCharges"
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " idstato  = " & RifStat
            ' The delete runs on cn, the destination, so this state's rows there are removed
            ' before being rewritten from the source.
            cn.Execute(Ssql)


            Ssql = "select TOP 5 * from BustePagaLocoLocalCharges"
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " idstato  = " & RifStat
            Ssql = Ssql & vbCrLf & " order by ComodoAutoNumberSede desc"
            rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd0.EOF = False Then
                My.Forms.ImportaParziale.Comunica.Text = "BustePagaLocoLocalCharges"
                My.Forms.ImportaParziale.Refresh()
                My.Forms.ImportaParziale.ProgressBar1.Visible = True
                ' MoveLast before RecordCount makes the keyset cursor report the full count. The
                ' step is the bar maximum divided by that count; e.g. maximum 100 and 4 rows give
                ' a step of 25, reaching 100 on the last row.
                rrcd0.MoveLast()
                MaxPerctLocale = My.Forms.ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                PasPerctLocale = 0
                rrcd0.MoveFirst()
                My.Forms.ImportaParziale.ProgressBar1.Value = PasPerctLocale
            End If
            ' Ind restarts at zero for every state, so the five-row cap applies per state.
            Dim Ind As Short = 0
            Do While rrcd0.EOF = False
                Ind = Ind + 1
                If Ind <= 5 Then
                    'se il campo è presente provvedo allìaggiornmento
                    Ssql = "select * from "
                    Ssql = Ssql & vbCrLf & " BustePagaLocoLocalCharges"
                    Ssql = Ssql & vbCrLf & " where "
                    Ssql = Ssql & vbCrLf & " ComodoAutoNumberSede =" & rrcd0.Fields("ComodoAutoNumberSede").Value
                    ' A ComodoAutoNumberSede with no match on cn gets a new row through AddNew, so
                    ' the same code both inserts and updates.
                    rrcd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    If rrcd1.EOF = True Then
                        rrcd1.AddNew()
                    End If
                    rrcd1.Fields("descrizione").Value = rrcd0.Fields("descrizione").Value
                    rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                    rrcd1.Fields("idsede").Value = rrcd0.Fields("idsede").Value
                    rrcd1.Fields("IdStato").Value = rrcd0.Fields("IdStato").Value
                    rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
                    rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
                    rrcd1.Update()
                    rrcd1.Close()

                    ' The bar wraps to zero rather than pass its maximum, because a larger Value
                    ' would raise an error and end the import.
                    If PasPerctLocale + MaxPerctLocale > My.Forms.ImportaParziale.ProgressBar1.Maximum Then
                        PasPerctLocale = 0
                    End If
                    PasPerctLocale = PasPerctLocale + MaxPerctLocale
                    My.Forms.ImportaParziale.ProgressBar1.Value = PasPerctLocale
                End If

                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        Next PS

        ' Logged once, after all countries, when no error stopped the import.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Buste Paga Loco - Conti di Base Oneri")

        Exit Sub
ERRORE:
        MsgBox(Err.Description)
        ' After an error the message is shown and the import stops: the open recordsets and the
        ' connection are closed, and no synchronisation record is written.
        Resume ERR_CHIUDI
ERR_CHIUDI:
        ' Lets every cleanup call run even when a recordset or the connection is already closed or
        ' has no pending edit.
        On Error Resume Next
        rrcd1.CancelUpdate()
        rrcd1.Close()
        rrcd0.Close()
        CnS.Close()
    End Sub
End Module
