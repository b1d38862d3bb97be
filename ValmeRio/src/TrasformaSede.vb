''' <summary>
''' Moves references from one seat id to another in the database reached through the shared
''' connection cn. Trasferisci_sede first records the old seat as a dependency of the new one,
''' copying its address and contact fields from Elencosedi into Elencosedidipendenze. It then
''' rewrites the seat columns of several tables to the new id inside one transaction. The shared
''' recordsets rrcd0 and rrcd1 and the shared sql buffer carry the work between steps, and
''' Close_rrcd is called on both the commit path and the rollback path.
''' </summary>
Module TrasformaSede
    ''' <summary>
    ''' Both ids are passed ByRef but only read. For example, with C_sede_old = 5 and C_Sede = 8,
    ''' progetti rows with idsede 5 end with idsede 8, and the dependency row stores idsede 8 with
    ''' iddipendenza 5.
    ''' </summary>
    Public Sub Trasferisci_sede(ByRef C_sede_old As Double, ByRef C_Sede As Double)

        ' The routine returns before touching the database when IsNt reports either id.
        If IsNt(C_sede_old) Then Exit Sub
        If IsNt(C_Sede) Then Exit Sub
        ' Equal ids leave nothing to remap, so the routine returns without opening recordsets or a
        ' transaction.
        If C_Sede = C_sede_old Then Exit Sub

        ' Until the remapping below, a runtime error skips to the next statement. The Alter Table fails once
        ' DataDefPSlip exists and execution continues, so the column is there before it is read
        ' below.
        On Error Resume Next
        sql = "Alter Table Elencosedi add DataDefPSlip smalldatetime NULL"
        cn.Execute(sql)

        ' Keyset cursors with pessimistic locking give updatable recordsets, which AddNew and
        ' Update below need. The ids are concatenated straight into the filter text.
        rrcd1.Open("select * from Elencosedidipendenze where  iddipendenza =" & C_sede_old, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rrcd0.Open("select * from Elencosedi where idsede =" & C_sede_old, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' The dependency row is written only when the old seat exists in Elencosedi. Otherwise no
        ' dependency row is touched, and the table updates below still run.
        If Not rrcd0.EOF Then
            With rrcd1
                ' With no existing dependency row a new one is added. When rows exist, the current
                ' row is overwritten instead, so transferring the same old seat again reuses that
                ' row.
                If .EOF Then .AddNew()
                ' A field copy that fails, such as one whose column is absent from either table,
                ' is skipped and the remaining fields are still written.
                On Error Resume Next
                .Fields("idsede").Value = C_Sede
                ' The old seat id is stored as iddipendenza under the new seat id, keeping the old
                ' seat as a dependency of the new one.
                .Fields("iddipendenza").Value = C_sede_old
                .Fields("città").Value = rrcd0.Fields("città").Value
                .Fields("Indirizzo").Value = rrcd0.Fields("Indirizzo").Value
                .Fields("statooprovincia").Value = rrcd0.Fields("statooprovincia").Value
                .Fields("cap").Value = rrcd0.Fields("cap").Value
                .Fields("IdStato").Value = rrcd0.Fields("IdStato").Value
                .Fields("telefonoufficio").Value = rrcd0.Fields("telefonoufficio").Value
                .Fields("numerofax").Value = rrcd0.Fields("numerofax").Value
                .Fields("indirizzopostaelettronica").Value = rrcd0.Fields("indirizzopostaelettronica").Value
                .Fields("Note").Value = rrcd0.Fields("Note").Value
                .Fields("idDatainvio").Value = rrcd0.Fields("idDatainvio").Value
                .Fields("DataDefPSlip").Value = rrcd0.Fields("DataDefPSlip").Value
                .Update()
                .Close()
            End With
        End If

        ' From here a failing update undoes the whole remapping and goes to the caller. EseguiSqlComm
        ' would log it and go on, so the updates run on cn.
        On Error GoTo ErroreTrasferimento
        ' All nine updates below share this transaction, so either every listed seat column moves
        ' to C_Sede or, after a failure, none does.
        cn.BeginTrans()

        sql = " Update "
        sql = sql & vbCrLf & " partitadoppia "
        sql = sql & vbCrLf & " set "
        ' The Double ids are turned into text with the current culture, so a whole id such as 8
        ' becomes "8" in the statement.
        sql = sql & vbCrLf & " idsedecompetenza = " & C_Sede
        sql = sql & vbCrLf & " where idsedecompetenza = " & C_sede_old
        cn.Execute(sql)

        sql = " Update "
        sql = sql & vbCrLf & " ProgettiDettaglioAttività "
        sql = sql & vbCrLf & " set "
        sql = sql & vbCrLf & " idsedecompetenza = " & C_Sede
        sql = sql & vbCrLf & " where idsedecompetenza = " & C_sede_old
        cn.Execute(sql)

        sql = " Update "
        sql = sql & vbCrLf & " Transfershq "
        sql = sql & vbCrLf & " set "
        sql = sql & vbCrLf & " idsede = " & C_Sede
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " idsede = " & C_sede_old
        cn.Execute(sql)

        sql = " Update "
        sql = sql & vbCrLf & " progetti "
        sql = sql & vbCrLf & " set "
        sql = sql & vbCrLf & " idsede = " & C_Sede
        sql = sql & vbCrLf & " where idsede = " & C_sede_old
        cn.Execute(sql)

        sql = "update partitadoppia "
        sql = sql & vbCrLf & " set idsedecompetenza = " & C_Sede
        sql = sql & vbCrLf & " where idsedecompetenza= " & C_sede_old
        cn.Execute(sql)

        sql = " Update "
        sql = sql & vbCrLf & " Transfershq "
        sql = sql & vbCrLf & " set "
        sql = sql & vbCrLf & " idsede = " & C_Sede
        sql = sql & vbCrLf & " where Idsede = " & C_sede_old
        cn.Execute(sql)

        sql = " Update "
        sql = sql & vbCrLf & " bustetesta "
        sql = sql & vbCrLf & " set "
        sql = sql & vbCrLf & " idsede = " & C_Sede
        sql = sql & vbCrLf & " where idsede = " & C_sede_old
        cn.Execute(sql)

        sql = " Update "
        sql = sql & vbCrLf & " bustetestapagamento "
        sql = sql & vbCrLf & " set "
        sql = sql & vbCrLf & " idsede = " & C_Sede
        sql = sql & vbCrLf & " where idsede= " & C_sede_old
        cn.Execute(sql)

        sql = " Update "
        sql = sql & vbCrLf & " percipientitesta "
        sql = sql & vbCrLf & " set "
        sql = sql & vbCrLf & " idsede = " & C_Sede
        sql = sql & vbCrLf & " where idsede = " & C_sede_old
        cn.Execute(sql)

        ' Commit is reached only after every update has run without error. Close_rrcd follows here
        ' just as it does on the rollback path.
        cn.CommitTrans()
        Close_rrcd()
        Exit Sub

ErroreTrasferimento:
        ' The error is captured before RollbackTrans and Close_rrcd run, because calls made in the
        ' handler could replace Err and lose the original failure.
        Dim ErroreRimappa As Exception = Err.GetException()
        cn.RollbackTrans()
        Close_rrcd()
        ' Rethrowing hands the original exception to the caller after the rollback, so the caller
        ' learns that the remapping did not happen.
        Throw ErroreRimappa

    End Sub


End Module
