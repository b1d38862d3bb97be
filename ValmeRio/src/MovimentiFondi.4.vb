' Rebuilds the ElencoFondi work table from four account-source tables, then assigns each stored
' account a numbered slot and hands its display text to CaricaCBLLabelCBL. Each source is scanned
' through rrcd0 while rrcd1 checks ElencoFondi for the same idconto, so an account listed in
' several sources is inserted once. Accounts whose idmastro lookup in conti is null are never
' inserted. Accounts with idmacro 2 or 3 take slots 0 to 22, and all others take slots 23 to 44.
' The stored id then records that slot.
Imports ADODB

Partial Friend Class MovimentiFondi
    Inherits System.Windows.Forms.Form

    Private Sub CaricaCBL()

        ' The CREATE TABLE fails once the table exists, and Resume Next lets that failure and any
        ' error in the first source loop pass silently.
        On Error Resume Next

        sql = "Create Table ElencoFondi  ("
        sql = sql & vbCrLf & " idAutonumber int not null identity(1,1),"
        sql = sql & vbCrLf & " id int not null,"
        sql = sql & vbCrLf & " idMacro int not null,"
        sql = sql & vbCrLf & " idconto int not null"
        sql = sql & vbCrLf & ")"
        EseguiSqlComm(sql)

        ' Rows are cleared on every call, so the table only holds the result of this run.
        EseguiSqlComm("delete from elencofondi")


        Dim trovato%

        ' Sources are merged in this order. The first to supply an idconto creates its row, and
        ' later sources skip it because the rrcd1 lookup is no longer empty.
        rrcd0.Open("select idconto from tabellacontiutiliTransfershq where idconto > 0", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Do While rrcd0.EOF = False


            If IsNt(rrcd0!idconto) = False Then


                sql = "select * from elencoFondi where idconto = " & rrcd0!idconto
                rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' A row is added only if the account is not yet stored and conti gives a non-null
                ' idmastro. IdMacro is then that idmastro, held in the Integer trovato.
                If rrcd1.EOF And Not IsNt(CaricaValore("conti", "idmastro", "idconto", rrcd0!idconto)) Then
                    rrcd1.AddNew()
                    rrcd1!idconto = rrcd0!idconto
                    C_Con = rrcd1!idconto
                    If IsNt(CaricaValore("conti", "idmastro", "idconto", C_Con)) = False Then
                        trovato = CaricaValore("conti", "idmastro", "idconto", C_Con)
                        rrcd1!IdMacro = trovato
                    Else
                        rrcd1!IdMacro = 0
                    End If

                    ' An id of -1 marks a row with no slot yet. The slot passes below overwrite it
                    ' with the slot index.
                    rrcd1!id = -1
                    rrcd1.Update()
                End If
                rrcd1.Close()

            End If

            rrcd0.MoveNext()


        Loop
        Close_rrcd()

        ' From here on, errors show their description and execution continues with the statement
        ' after the failing one.
        On Error GoTo L1

        rrcd0.Open("select idconto from TabellaContiUtiliFlag where idconto > 0", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Do While rrcd0.EOF = False

            If IsNt(rrcd0!idconto) = False Then


                sql = "select * from elencoFondi where idconto = " & rrcd0!idconto
                rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                C_Con = rrcd0!idconto
                If rrcd1.EOF And Not IsNt(CaricaValore("conti", "idmastro", "idconto", C_Con)) Then
                    rrcd1.AddNew()
                    rrcd1!idconto = rrcd0!idconto
                    If IsNt(CaricaValore("conti", "idmastro", "idconto", C_Con)) = False Then
                        trovato = CaricaValore("conti", "idmastro", "idconto", C_Con)
                        rrcd1!IdMacro = trovato
                    Else
                        rrcd1!IdMacro = 0
                    End If

                    rrcd1!id = -1
                    rrcd1.Update()
                End If
                rrcd1.Close()

            End If

            rrcd0.MoveNext()

        Loop
        rrcd0.Close()

        ' Only rows of tabellacontiutili whose id is 7 are taken from this table.
        rrcd0.Open("select idconto from tabellacontiutili where id=7", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Do While rrcd0.EOF = False

            If IsNt(rrcd0!idconto) = False Then


                sql = "select * from elencoFondi  where idconto = " & rrcd0!idconto
                rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                C_Con = rrcd0!idconto
                If rrcd1.EOF And Not IsNt(CaricaValore("conti", "idmastro", "idconto", C_Con)) Then
                    rrcd1.AddNew()
                    rrcd1!idconto = rrcd0!idconto
                    If IsNt(CaricaValore("conti", "idmastro", "idconto", C_Con)) = False Then
                        trovato = CaricaValore("conti", "idmastro", "idconto", C_Con)
                        rrcd1!IdMacro = trovato
                    Else
                        rrcd1!IdMacro = 0
                    End If

                    rrcd1!id = -1
                    rrcd1.Update()
                End If
                rrcd1.Close()

            End If
            rrcd0.MoveNext()

        Loop
        rrcd0.Close()

        ' Unlike the earlier sources, this query has no idconto > 0 filter. Null idconto values
        ' are still skipped by the IsNt check.
        rrcd0.Open("select idconto from TabellaContiUtiliContributi ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Do While rrcd0.EOF = False

            If IsNt(rrcd0!idconto) = False Then


                sql = "select * from elencoFondi  where idconto = " & rrcd0!idconto
                rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                C_Con = rrcd0!idconto
                If rrcd1.EOF And Not IsNt(CaricaValore("conti", "idmastro", "idconto", C_Con)) Then
                    rrcd1.AddNew()
                    rrcd1!idconto = rrcd0!idconto
                    C_Con = rrcd0!idconto
                    If IsNt(CaricaValore("conti", "idmastro", "idconto", C_Con)) = False Then
                        trovato = CaricaValore("conti", "idmastro", "idconto", C_Con)
                        rrcd1!IdMacro = trovato
                    Else
                        rrcd1!IdMacro = 0
                    End If

                    rrcd1!id = -1
                    rrcd1.Update()
                End If
                rrcd1.Close()

            End If
            rrcd0.MoveNext()

        Loop

        On Error GoTo L1

        rrcd0.Close()

        DisableCheckCBL()

        Dim valore$


        '*******************PROGETTI*********************
        sql = "select e.idconto,contoreport + ' ' + nomeconto as Nomeconto from elencofondi E "
        sql = sql & vbCrLf & " inner join conti on conti.idconto=e.idconto"
        ' Accounts with macro 2 or 3 fill the first slot range, sorted by contoreport.
        sql = sql & vbCrLf & " where E.idmacro between 2 and 3"
        sql = sql & vbCrLf & " order by contoreport"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
        ' Starting at -1 makes the first row slot 0. The exit at 23 allows at most 23 rows, slots
        ' 0 to 22. A row whose concatenated name is null still uses up its index, leaving that
        ' slot without text.
        i = -1
        Do While rrcd1.EOF = False

            i += 1
            If i = 23 Then Exit Do

            C_Con = rrcd1!idconto

            If IsNt(rrcd1!nomeconto) = False Then
                valore = rrcd1!nomeconto
                CaricaCBLLabelCBL(i, valore)

                ' Saving the slot index lets later code map a slot back to its account.
                sql = "update elencofondi set id = " & i & " where idconto = " & rrcd1!idconto
                On Error GoTo L1
                cn.Execute(sql)

            End If

            rrcd1.MoveNext()


        Loop
        rrcd1.Close()

        '*******************FONDI AZIENDALI*********************

        sql = "select e.idconto,contoreport from elencofondi E "
        sql = sql & vbCrLf & " inner join conti on conti.idconto=e.idconto"
        ' Every other macro value, including 0, goes to the second range.
        sql = sql & vbCrLf & " where not e.idmacro = 2 and not e.idmacro =3"
        sql = sql & vbCrLf & " order by contoreport"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)

        ' Starting at 22 makes the first row slot 23. The exit at 45 allows slots 23 to 44, which
        ' is 22 rows. Here the label text is read from conti for each row instead of from the
        ' query.
        i = 22
        Do While rrcd1.EOF = False

            i += 1
            If i = 45 Then Exit Do

            C_Con = rrcd1!idconto

            ' The index is already consumed before this check. A row whose idmastro is null leaves
            ' its slot unlabeled and keeps id -1.
            If IsNt(CaricaValore("conti", "idmastro", "idconto", C_Con)) = False Then
                valore = CaricaValore("conti", "contoreport + ' ' + nomeconto ", "idconto", C_Con)
                CaricaCBLLabelCBL(i, valore)

                sql = "update elencofondi set id = " & i & " where idconto = " & rrcd1!idconto
                EseguiSqlComm(sql)

            End If

            rrcd1.MoveNext()


        Loop

        rrcd1.Close()

        Exit Sub
L1:

        ' Control returns to the statement after the error, so one failed update or insert does
        ' not stop the rest of the load.
        MsgBox(Err().Description())
        Resume Next

    End Sub


End Class
