''' <summary>
''' Reads the first row of the Sede table into shared globals and returns its città value, and reads
''' or sets the ModuloFattura flag in Datiazienda. IdSedeGlobal stores idsede in Id_SedeGlobale and
''' C_SedeCompetenza, and idstato in Id_StatoGlobale. On an empty table, or an id that IsNt flags,
''' it shows messages and returns "". F_vellalor fills in ModuloFattura when it is missing and
''' returns the stored value. Both query through the shared connection cn.
''' </summary>
Module Identificasede
    Public V_vellalor As Boolean

    Public Function IdSedeGlobal() As String
        On Error Resume Next

Istruzione80:
        TblInput = "Select * from Sede"
        Dim RsSede As ADODB.Recordset
        RsSede = New ADODB.Recordset
        RsSede.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' An empty table falls to the Err.Description message, then the missing-site message, and
        ' the function returns "".
        If RsSede.EOF Then
        Else

            RsSede.MoveFirst()
            Id_SedeGlobale = RsSede.Fields("idsede").Value
            Id_StatoGlobale = RsSede.Fields("idstato").Value
            IdSedeGlobal = RsSede.Fields("città").Value

            C_SedeCompetenza = Id_SedeGlobale

            RsSede.Close()
            RsSede = Nothing

            ' If IsNt flags the id just read, the site is reported missing.
            If IsNt(Id_SedeGlobale) Then GoTo MancaSede
            Return IdSedeGlobal
        End If
        MsgBox(Err.Description)
MancaSede:
        MsgBox(S_MancaSede, vbExclamation)


        RsSede.Close()
        RsSede = Nothing
        ' Callers can test for "" to find that no site was read.
        IdSedeGlobal = ""
        Return IdSedeGlobal


    End Function
    ''' <summary>
    ''' These stay 0 until IdSedeGlobal reads a row.
    ''' </summary>
    Public Id_SedeGlobale As Double = 0
    Public Id_StatoGlobale As Double = 0
    Public Id_sedeglobalelocal As Double = 0

    Function F_vellalor() As Boolean
        F_vellalor = False


        On Error Resume Next


        With rrcd1

            .Open("select * from Datiazienda", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If Not .EOF Then

                ' A missing flag is written back once, so later calls read the stored value. It
                ' becomes True only when Nome contains vellalor in any letter case.
                If IsDBNull(.Fields("ModuloFattura").Value) Or IsNt(.Fields("ModuloFattura").Value) Then
                    .Fields("ModuloFattura").Value = False
                    If LCase(.Fields("Nome").Value) Like "*vellalor*" Then
                        .Fields("ModuloFattura").Value = True
                    End If
                    .Update()
                End If
                ' With no Datiazienda row, the result stays False.
                F_vellalor = .Fields("ModuloFattura").Value
            End If
            .Close()

        End With
    End Function
End Module
