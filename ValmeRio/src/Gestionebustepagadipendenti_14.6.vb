' Writes one of eight amounts, chosen by i from 0 to 7, into the bustepagairpef table for the
' current Id_Busta, and keeps a matching per-slot row in the BustePagaIrpef table whose name ends
' in NomePc. Row i + 1 of that second table stores, in its IdBusta field, the idautonumber of the
' bustepagairpef row the slot last wrote, so a later save edits that row instead of adding a new
' one. When IsNt is true for the slot's text box, the linked row is deleted and the slot row is
' zeroed. Otherwise the amount is split by sign into ImportoAvere or ImportoDare on both rows, and
' the link is refreshed. The recordsets rrcd0 and rrcd1, the connection cn and the fields
' Id_Busta, NomePc and sql are shared with the rest of the form, and each call reuses both
' recordsets.
Imports ADODB


Partial Class Gestionebustepagadipendenti_14
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' The method only reads i, so passing it ByRef leaves the caller's value unchanged. Slot k
    ''' uses text box ImpIrpefk, account ArrContoIrpefk and slot row k + 1. For example, i = 2 works
    ''' on ImpIrpef2, ArrContoIrpef2 and slot row idautonumber 3.
    ''' </summary>
    Private Sub SalvataggioIrpefTemp(ByRef i As Short)
        ' Every failure shows its message through errorgest and execution goes on with the next
        ' statement. A text that does not convert to a number, or a failed Open, does not stop the
        ' method, and the later steps still run.
        On Error GoTo errorgest
        ' This is the clearing branch. A case acts only when IsNt is true for its own text box.
        ' Otherwise, and for any i outside 0 to 7, control falls through to the saving code below.
        Select Case i
            Case 0
                ' These are the clearing steps for slot 0. Slots 1 to 7 repeat them with only the
                ' text box and row number changed.
                If IsNt(ImpIrpef0.Text) Then

                    ' Rows of this busta whose two amounts already add up to zero are removed
                    ' first. This runs even if the slot row turns out to be missing.
                    EseguiSqlComm("delete from bustepagairpef where idbusta = " & Id_Busta & " and (importodare+importoavere) =0")
                    ' Slot 0 opens slot row 1. The keyset cursor with a pessimistic lock lets the
                    ' fields be edited in place and written back with Update.
                    rrcd0.Open("select * from BustePagaIrpef" & NomePc & " where idautonumber = " & i + 1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If Not rrcd0.EOF Then
                        ' When IsNt is false for the link, the link points at the bustepagairpef
                        ' row this slot wrote last time. That row is deleted by its idautonumber,
                        ' so clearing the box also removes the amount that was posted.
                        If Not IsNt(rrcd0.Fields("IdBusta").Value) Then
                            EseguiSqlComm("delete from bustepagairpef where idautonumber=" & rrcd0.Fields("IdBusta").Value)
                        End If
                        ' With the link set to 0, the next save of this slot looks up
                        ' bustepagairpef idautonumber 0. Unless some row carries that id, nothing
                        ' matches and a fresh row is added.
                        rrcd0.Fields("IdBusta").Value = 0
                        rrcd0.Fields("idconto").Value = 0
                        rrcd0.Fields("ImportoDare").Value = 0
                        rrcd0.Fields("ImportoAvere").Value = 0
                        rrcd0.Fields("ComodoAutoNumberSede").Value = 0
                        rrcd0.Fields("idsedelocale").Value = 0
                        ' Update writes the zeroed slot row. Close frees rrcd0, because ADODB
                        ' refuses to Open a recordset that is already open. Exit Sub then skips
                        ' the saving code and its final delete.
                        rrcd0.Update()
                    End If
                    rrcd0.Close()
                    Exit Sub
                End If
            ' For slot 1, the same clearing runs on slot row 2 when IsNt is true for ImpIrpef1.
            Case 1
                If IsNt(ImpIrpef1.Text) Then

                    EseguiSqlComm("delete from bustepagairpef where idbusta = " & Id_Busta & " and (importodare+importoavere) =0")
                    ' Here i + 1 is 2, so only the second slot row is touched.
                    rrcd0.Open("select * from BustePagaIrpef" & NomePc & " where idautonumber = " & i + 1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If Not rrcd0.EOF Then
                        If Not IsNt(rrcd0.Fields("IdBusta").Value) Then
                            EseguiSqlComm("delete from bustepagairpef where idautonumber=" & rrcd0.Fields("IdBusta").Value)
                        End If
                        rrcd0.Fields("IdBusta").Value = 0
                        rrcd0.Fields("idconto").Value = 0
                        rrcd0.Fields("ImportoDare").Value = 0
                        rrcd0.Fields("ImportoAvere").Value = 0
                        rrcd0.Fields("ComodoAutoNumberSede").Value = 0
                        rrcd0.Fields("idsedelocale").Value = 0
                        rrcd0.Update()
                    End If
                    rrcd0.Close()
                    Exit Sub
                End If
            ' For slot 2, clearing works on slot row 3 and is triggered by ImpIrpef2.
            Case 2
                If IsNt(ImpIrpef2.Text) Then

                    EseguiSqlComm("delete from bustepagairpef where idbusta = " & Id_Busta & " and (importodare+importoavere) =0")
                    rrcd0.Open("select * from BustePagaIrpef" & NomePc & " where idautonumber = " & i + 1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If Not rrcd0.EOF Then
                        If Not IsNt(rrcd0.Fields("IdBusta").Value) Then
                            EseguiSqlComm("delete from bustepagairpef where idautonumber=" & rrcd0.Fields("IdBusta").Value)
                        End If
                        rrcd0.Fields("IdBusta").Value = 0
                        rrcd0.Fields("idconto").Value = 0
                        rrcd0.Fields("ImportoDare").Value = 0
                        rrcd0.Fields("ImportoAvere").Value = 0
                        rrcd0.Fields("ComodoAutoNumberSede").Value = 0
                        rrcd0.Fields("idsedelocale").Value = 0
                        rrcd0.Update()
                    End If
                    rrcd0.Close()
                    Exit Sub
                End If
            ' For slot 3, clearing works on slot row 4 and is triggered by ImpIrpef3.
            Case 3
                If IsNt(ImpIrpef3.Text) Then

                    EseguiSqlComm("delete from bustepagairpef where idbusta = " & Id_Busta & " and (importodare+importoavere) =0")
                    rrcd0.Open("select * from BustePagaIrpef" & NomePc & " where idautonumber = " & i + 1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If Not rrcd0.EOF Then
                        If Not IsNt(rrcd0.Fields("IdBusta").Value) Then
                            EseguiSqlComm("delete from bustepagairpef where idautonumber=" & rrcd0.Fields("IdBusta").Value)
                        End If
                        rrcd0.Fields("IdBusta").Value = 0
                        rrcd0.Fields("idconto").Value = 0
                        rrcd0.Fields("ImportoDare").Value = 0
                        rrcd0.Fields("ImportoAvere").Value = 0
                        rrcd0.Fields("ComodoAutoNumberSede").Value = 0
                        rrcd0.Fields("idsedelocale").Value = 0
                        rrcd0.Update()
                    End If
                    rrcd0.Close()
                    Exit Sub
                End If
            ' For slot 4, clearing works on slot row 5 and is triggered by ImpIrpef4.
            Case 4
                If IsNt(ImpIrpef4.Text) Then

                    EseguiSqlComm("delete from bustepagairpef where idbusta = " & Id_Busta & " and (importodare+importoavere) =0")
                    rrcd0.Open("select * from BustePagaIrpef" & NomePc & " where idautonumber = " & i + 1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If Not rrcd0.EOF Then
                        If Not IsNt(rrcd0.Fields("IdBusta").Value) Then
                            EseguiSqlComm("delete from bustepagairpef where idautonumber=" & rrcd0.Fields("IdBusta").Value)
                        End If
                        rrcd0.Fields("IdBusta").Value = 0
                        rrcd0.Fields("idconto").Value = 0
                        rrcd0.Fields("ImportoDare").Value = 0
                        rrcd0.Fields("ImportoAvere").Value = 0
                        rrcd0.Fields("ComodoAutoNumberSede").Value = 0
                        rrcd0.Fields("idsedelocale").Value = 0
                        rrcd0.Update()
                    End If
                    rrcd0.Close()
                    Exit Sub
                End If
            ' For slot 5, clearing works on slot row 6 and is triggered by ImpIrpef5.
            Case 5
                If IsNt(ImpIrpef5.Text) Then

                    EseguiSqlComm("delete from bustepagairpef where idbusta = " & Id_Busta & " and (importodare+importoavere) =0")
                    rrcd0.Open("select * from BustePagaIrpef" & NomePc & " where idautonumber = " & i + 1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If Not rrcd0.EOF Then
                        If Not IsNt(rrcd0.Fields("IdBusta").Value) Then
                            EseguiSqlComm("delete from bustepagairpef where idautonumber=" & rrcd0.Fields("IdBusta").Value)
                        End If
                        rrcd0.Fields("IdBusta").Value = 0
                        rrcd0.Fields("idconto").Value = 0
                        rrcd0.Fields("ImportoDare").Value = 0
                        rrcd0.Fields("ImportoAvere").Value = 0
                        rrcd0.Fields("ComodoAutoNumberSede").Value = 0
                        rrcd0.Fields("idsedelocale").Value = 0
                        rrcd0.Update()
                    End If
                    rrcd0.Close()
                    Exit Sub
                End If
            ' For slot 6, clearing works on slot row 7 and is triggered by ImpIrpef6.
            Case 6
                If IsNt(ImpIrpef6.Text) Then

                    EseguiSqlComm("delete from bustepagairpef where idbusta = " & Id_Busta & " and (importodare+importoavere) =0")
                    rrcd0.Open("select * from BustePagaIrpef" & NomePc & " where idautonumber = " & i + 1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If Not rrcd0.EOF Then
                        If Not IsNt(rrcd0.Fields("IdBusta").Value) Then
                            EseguiSqlComm("delete from bustepagairpef where idautonumber=" & rrcd0.Fields("IdBusta").Value)
                        End If
                        rrcd0.Fields("IdBusta").Value = 0
                        rrcd0.Fields("idconto").Value = 0
                        rrcd0.Fields("ImportoDare").Value = 0
                        rrcd0.Fields("ImportoAvere").Value = 0
                        rrcd0.Fields("ComodoAutoNumberSede").Value = 0
                        rrcd0.Fields("idsedelocale").Value = 0
                        rrcd0.Update()
                    End If
                    rrcd0.Close()
                    Exit Sub
                End If
            ' For slot 7, clearing works on slot row 8 and is triggered by ImpIrpef7. This is the
            ' highest row this method reaches.
            Case 7
                If IsNt(ImpIrpef7.Text) Then

                    EseguiSqlComm("delete from bustepagairpef where idbusta = " & Id_Busta & " and (importodare+importoavere) =0")
                    rrcd0.Open("select * from BustePagaIrpef" & NomePc & " where idautonumber = " & i + 1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If Not rrcd0.EOF Then
                        If Not IsNt(rrcd0.Fields("IdBusta").Value) Then
                            EseguiSqlComm("delete from bustepagairpef where idautonumber=" & rrcd0.Fields("IdBusta").Value)
                        End If
                        rrcd0.Fields("IdBusta").Value = 0
                        rrcd0.Fields("idconto").Value = 0
                        rrcd0.Fields("ImportoDare").Value = 0
                        rrcd0.Fields("ImportoAvere").Value = 0
                        rrcd0.Fields("ComodoAutoNumberSede").Value = 0
                        rrcd0.Fields("idsedelocale").Value = 0
                        rrcd0.Update()
                    End If
                    rrcd0.Close()
                    Exit Sub
                End If
        End Select

        ' This is the saving path. The slot row is opened first because its IdBusta link decides
        ' which bustepagairpef row gets written.
        rrcd0.Open("select * from BustePagaIrpef" & NomePc & " where idautonumber = " & i + 1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' If slot row i + 1 does not exist, nothing is saved for this slot and only the final
        ' delete runs.
        If Not rrcd0.EOF Then
            ' The sql field is overwritten here with a lookup of the row this slot wrote last
            ' time, by its idautonumber.
            sql = "Select * from bustepagairpef where idautonumber=" & rrcd0.Fields("IdBusta").Value & " order by idautonumber"
            With rrcd1
                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' If there is no match, a new row is added. That happens on a first save, after a
                ' clearing reset the link to 0, or after the final delete removed the linked row.
                ' If there is a match, the existing row is edited.
                If .EOF Then .AddNew()
                ' The row is reassigned to the current Id_Busta. Both amounts are zeroed before
                ' the sign split, so whichever side the split does not choose stays 0.
                .Fields("IdBusta").Value = Id_Busta
                .Fields("ImportoAvere").Value = 0
                .Fields("ImportoDare").Value = 0
                Select Case i
                    Case 0
                        ' For slot 0, a positive amount goes to ImportoAvere as typed, and
                        ' anything else goes to ImportoDare negated. For example, "250" gives
                        ' Avere 250 and Dare 0, "-80" gives Dare 80 and Avere 0, and "0" gives
                        ' both 0.
                        .Fields("idconto").Value = ArrContoIrpef0
                        ' Adding 0 to the Text makes the Select compare a number rather than a
                        ' string. This is why "-80" falls into Case Else.
                        Select Case ImpIrpef0.Text + 0
                            Case Is > 0
                                .Fields("ImportoDare").Value = 0
                                .Fields("ImportoAvere").Value = ImpIrpef0.Text
                            Case Else
                                .Fields("ImportoDare").Value = ImpIrpef0.Text * -1
                                .Fields("ImportoAvere").Value = 0
                        End Select
                        '** fare anche la tabella ricalcolata
                        On Error GoTo errorgest
                        If rrcd0.EOF Then
                            rrcd0.AddNew()
                            rrcd0.Fields("IdBusta").Value = Id_Busta
                        End If
                        ' The slot row gets the same account and the same signed split as the
                        ' bustepagairpef row, so both tables hold matching amounts for this slot.
                        ' Its IdBusta is not changed here; it is refreshed once the main row is
                        ' saved.
                        rrcd0.Fields("idconto").Value = ArrContoIrpef0
                        rrcd0.Fields("ImportoAvere").Value = 0
                        rrcd0.Fields("ImportoDare").Value = 0
                        Select Case ImpIrpef0.Text + 0
                            Case Is > 0
                                rrcd0.Fields("ImportoDare").Value = 0
                                rrcd0.Fields("ImportoAvere").Value = ImpIrpef0.Text
                            Case Else
                                rrcd0.Fields("ImportoDare").Value = ImpIrpef0.Text * -1
                                rrcd0.Fields("ImportoAvere").Value = 0
                        End Select
                        ' rrcd0 is saved and closed inside the case. After that, only rrcd1 is
                        ' still open for the final Update and the link refresh.
                        rrcd0.Update()
                        rrcd0.Close()
                    Case 1
                        ' Slot 1 uses account ArrContoIrpef1 and box ImpIrpef1. The split matches
                        ' slot 0, so "-40" posts Dare 40 and Avere 0.
                        .Fields("idconto").Value = ArrContoIrpef1
                        Select Case ImpIrpef1.Text + 0
                            Case Is > 0
                                .Fields("ImportoDare").Value = 0
                                .Fields("ImportoAvere").Value = ImpIrpef1.Text
                            Case Else
                                .Fields("ImportoDare").Value = ImpIrpef1.Text * -1
                                .Fields("ImportoAvere").Value = 0
                        End Select
                        '** fare anche la tabella ricalcolata
                        On Error GoTo errorgest
                        If rrcd0.EOF Then
                            rrcd0.AddNew()
                            rrcd0.Fields("IdBusta").Value = Id_Busta
                        End If
                        ' Slot row 2 receives the same account and amounts as the bustepagairpef
                        ' row for slot 1.
                        rrcd0.Fields("idconto").Value = ArrContoIrpef1
                        rrcd0.Fields("ImportoAvere").Value = 0
                        rrcd0.Fields("ImportoDare").Value = 0
                        Select Case ImpIrpef1.Text + 0
                            Case Is > 0
                                rrcd0.Fields("ImportoDare").Value = 0
                                rrcd0.Fields("ImportoAvere").Value = ImpIrpef1.Text
                            Case Else
                                rrcd0.Fields("ImportoDare").Value = ImpIrpef1.Text * -1
                                rrcd0.Fields("ImportoAvere").Value = 0
                        End Select
                        rrcd0.Update()
                        rrcd0.Close()
                    Case 2
                        ' Slot 2 uses ArrContoIrpef2 and ImpIrpef2. For example, "12.5" is
                        ' positive and posts Avere 12.5.
                        .Fields("idconto").Value = ArrContoIrpef2
                        Select Case ImpIrpef2.Text + 0
                            Case Is > 0
                                .Fields("ImportoDare").Value = 0
                                .Fields("ImportoAvere").Value = ImpIrpef2.Text
                            Case Else
                                .Fields("ImportoDare").Value = ImpIrpef2.Text * -1
                                .Fields("ImportoAvere").Value = 0
                        End Select
                        '** fare anche la tabella ricalcolata
                        On Error GoTo errorgest
                        If rrcd0.EOF Then
                            rrcd0.AddNew()
                            rrcd0.Fields("IdBusta").Value = Id_Busta
                        End If
                        ' Slot row 3 mirrors the slot 2 amounts before it is closed.
                        rrcd0.Fields("idconto").Value = ArrContoIrpef2
                        rrcd0.Fields("ImportoAvere").Value = 0
                        rrcd0.Fields("ImportoDare").Value = 0
                        Select Case ImpIrpef2.Text + 0
                            Case Is > 0
                                rrcd0.Fields("ImportoDare").Value = 0
                                rrcd0.Fields("ImportoAvere").Value = ImpIrpef2.Text
                            Case Else
                                rrcd0.Fields("ImportoDare").Value = ImpIrpef2.Text * -1
                                rrcd0.Fields("ImportoAvere").Value = 0
                        End Select
                        rrcd0.Update()
                        rrcd0.Close()
                    Case 3
                        ' Slot 3 uses ArrContoIrpef3 and ImpIrpef3 with the same sign split.
                        .Fields("idconto").Value = ArrContoIrpef3
                        Select Case ImpIrpef3.Text + 0
                            Case Is > 0
                                .Fields("ImportoDare").Value = 0
                                .Fields("ImportoAvere").Value = ImpIrpef3.Text
                            Case Else
                                .Fields("ImportoDare").Value = ImpIrpef3.Text * -1
                                .Fields("ImportoAvere").Value = 0
                        End Select
                        '** fare anche la tabella ricalcolata
                        On Error GoTo errorgest
                        If rrcd0.EOF Then
                            rrcd0.AddNew()
                            rrcd0.Fields("IdBusta").Value = Id_Busta
                        End If
                        ' Slot row 4 mirrors the slot 3 amounts.
                        rrcd0.Fields("idconto").Value = ArrContoIrpef3
                        rrcd0.Fields("ImportoAvere").Value = 0
                        rrcd0.Fields("ImportoDare").Value = 0
                        Select Case ImpIrpef3.Text + 0
                            Case Is > 0
                                rrcd0.Fields("ImportoDare").Value = 0
                                rrcd0.Fields("ImportoAvere").Value = ImpIrpef3.Text
                            Case Else
                                rrcd0.Fields("ImportoDare").Value = ImpIrpef3.Text * -1
                                rrcd0.Fields("ImportoAvere").Value = 0
                        End Select
                        rrcd0.Update()
                        rrcd0.Close()
                    Case 4
                        ' Slot 4 uses ArrContoIrpef4 and ImpIrpef4 with the same sign split.
                        .Fields("idconto").Value = ArrContoIrpef4
                        Select Case ImpIrpef4.Text + 0
                            Case Is > 0
                                .Fields("ImportoDare").Value = 0
                                .Fields("ImportoAvere").Value = ImpIrpef4.Text
                            Case Else
                                .Fields("ImportoDare").Value = ImpIrpef4.Text * -1
                                .Fields("ImportoAvere").Value = 0
                        End Select
                        '** fare anche la tabella ricalcolata
                        On Error GoTo errorgest
                        If rrcd0.EOF Then
                            rrcd0.AddNew()
                            rrcd0.Fields("IdBusta").Value = Id_Busta
                        End If
                        ' Slot row 5 mirrors the slot 4 amounts.
                        rrcd0.Fields("idconto").Value = ArrContoIrpef4
                        rrcd0.Fields("ImportoAvere").Value = 0
                        rrcd0.Fields("ImportoDare").Value = 0
                        Select Case ImpIrpef4.Text + 0
                            Case Is > 0
                                rrcd0.Fields("ImportoDare").Value = 0
                                rrcd0.Fields("ImportoAvere").Value = ImpIrpef4.Text
                            Case Else
                                rrcd0.Fields("ImportoDare").Value = ImpIrpef4.Text * -1
                                rrcd0.Fields("ImportoAvere").Value = 0
                        End Select
                        rrcd0.Update()
                        rrcd0.Close()
                    Case 5
                        ' Slot 5 uses ArrContoIrpef5 and ImpIrpef5 with the same sign split.
                        .Fields("idconto").Value = ArrContoIrpef5
                        Select Case ImpIrpef5.Text + 0
                            Case Is > 0
                                .Fields("ImportoDare").Value = 0
                                .Fields("ImportoAvere").Value = ImpIrpef5.Text
                            Case Else
                                .Fields("ImportoDare").Value = ImpIrpef5.Text * -1
                                .Fields("ImportoAvere").Value = 0
                        End Select
                        '** fare anche la tabella ricalcolata
                        On Error GoTo errorgest
                        If rrcd0.EOF Then
                            rrcd0.AddNew()
                            rrcd0.Fields("IdBusta").Value = Id_Busta
                        End If
                        ' Slot row 6 mirrors the slot 5 amounts.
                        rrcd0.Fields("idconto").Value = ArrContoIrpef5
                        rrcd0.Fields("ImportoAvere").Value = 0
                        rrcd0.Fields("ImportoDare").Value = 0
                        Select Case ImpIrpef5.Text + 0
                            Case Is > 0
                                rrcd0.Fields("ImportoDare").Value = 0
                                rrcd0.Fields("ImportoAvere").Value = ImpIrpef5.Text
                            Case Else
                                rrcd0.Fields("ImportoDare").Value = ImpIrpef5.Text * -1
                                rrcd0.Fields("ImportoAvere").Value = 0
                        End Select
                        rrcd0.Update()
                        rrcd0.Close()
                    Case 6
                        ' Slot 6 uses ArrContoIrpef6 and ImpIrpef6 with the same sign split.
                        .Fields("idconto").Value = ArrContoIrpef6
                        Select Case ImpIrpef6.Text + 0
                            Case Is > 0
                                .Fields("ImportoDare").Value = 0
                                .Fields("ImportoAvere").Value = ImpIrpef6.Text
                            Case Else
                                .Fields("ImportoDare").Value = ImpIrpef6.Text * -1
                                .Fields("ImportoAvere").Value = 0
                        End Select
                        '** fare anche la tabella ricalcolata
                        On Error GoTo errorgest
                        If rrcd0.EOF Then
                            rrcd0.AddNew()
                            rrcd0.Fields("IdBusta").Value = Id_Busta
                        End If
                        ' Slot row 7 mirrors the slot 6 amounts.
                        rrcd0.Fields("idconto").Value = ArrContoIrpef6
                        rrcd0.Fields("ImportoAvere").Value = 0
                        rrcd0.Fields("ImportoDare").Value = 0
                        Select Case ImpIrpef6.Text + 0
                            Case Is > 0
                                rrcd0.Fields("ImportoDare").Value = 0
                                rrcd0.Fields("ImportoAvere").Value = ImpIrpef6.Text
                            Case Else
                                rrcd0.Fields("ImportoDare").Value = ImpIrpef6.Text * -1
                                rrcd0.Fields("ImportoAvere").Value = 0
                        End Select
                        rrcd0.Update()
                        rrcd0.Close()
                    Case 7
                        ' Slot 7 uses ArrContoIrpef7 and ImpIrpef7. It is the last case, so an i
                        ' above 7 matches nothing here.
                        .Fields("idconto").Value = ArrContoIrpef7
                        Select Case ImpIrpef7.Text + 0
                            Case Is > 0
                                .Fields("ImportoDare").Value = 0
                                .Fields("ImportoAvere").Value = ImpIrpef7.Text
                            Case Else
                                .Fields("ImportoDare").Value = ImpIrpef7.Text * -1
                                .Fields("ImportoAvere").Value = 0
                        End Select
                        '** fare anche la tabella ricalcolata
                        On Error GoTo errorgest
                        If rrcd0.EOF Then
                            rrcd0.AddNew()
                            rrcd0.Fields("IdBusta").Value = Id_Busta
                        End If
                        ' Slot row 8 mirrors the slot 7 amounts.
                        rrcd0.Fields("idconto").Value = ArrContoIrpef7
                        rrcd0.Fields("ImportoAvere").Value = 0
                        rrcd0.Fields("ImportoDare").Value = 0
                        Select Case ImpIrpef7.Text + 0
                            Case Is > 0
                                rrcd0.Fields("ImportoDare").Value = 0
                                rrcd0.Fields("ImportoAvere").Value = ImpIrpef7.Text
                            Case Else
                                rrcd0.Fields("ImportoDare").Value = ImpIrpef7.Text * -1
                                rrcd0.Fields("ImportoAvere").Value = 0
                        End Select
                        rrcd0.Update()
                        rrcd0.Close()
                End Select
                ' Update writes the bustepagairpef row, new or edited, before its idautonumber is
                ' read for the link. For an i outside 0 to 7 whose slot row exists, the row is
                ' saved with both amounts at 0 and no account set here, and the final delete then
                ' removes it.
                .Update()
                ' The saved row's idautonumber is stored in slot row i + 1, so the next call for
                ' this slot finds and edits that same row.
                EseguiSqlComm("update BustePagaIrpef" & NomePc & " set IdBusta = " & .Fields("idautonumber").Value & " where idautonumber = " & i + 1)
                ' Errors show their message and resume at the next statement, so Close and the
                ' final delete still run.
                On Error GoTo errorgest
                ' Closing rrcd1 lets the next call open it again.
                .Close()
            End With

        End If
        ' Any row of this busta left with Dare plus Avere equal to 0 is removed here, such as one
        ' saved from a "0" entry. The slot row still links to the deleted id, so the next save of
        ' that slot finds no row and adds a new one.
        EseguiSqlComm("delete from bustepagairpef where idbusta = " & Id_Busta & " and (importodare+importoavere) =0")
        ' Exit Sub keeps the normal flow from running into the handler below.
        Exit Sub
errorgest:
        ' The handler shows Err.Description, and Resume Next continues with the statement after
        ' the one that failed. One call can therefore show several message boxes.
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Class
