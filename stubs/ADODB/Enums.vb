' Stand-in for the ADODB COM library: the enums the parts use, with ADO's own values
' (the parts also pass them as plain numbers, e.g. rs.Open(sql, cn, 3, 2)).

Public Enum CursorTypeEnum
    adOpenUnspecified = -1
    adOpenForwardOnly = 0
    adOpenKeyset = 1
    adOpenDynamic = 2
    adOpenStatic = 3
End Enum

Public Enum LockTypeEnum
    adLockUnspecified = -1
    adLockReadOnly = 1
    adLockPessimistic = 2
    adLockOptimistic = 3
    adLockBatchOptimistic = 4
End Enum

Public Enum CommandTypeEnum
    adCmdUnspecified = -1
    adCmdText = 1
    adCmdTable = 2
    adCmdStoredProc = 4
    adCmdUnknown = 8
    adCmdDefault = 8
End Enum

Public Enum CursorLocationEnum
    adUseNone = 1
    adUseServer = 2
    adUseClient = 3
End Enum

Public Enum CursorOptionEnum
    adHoldRecords = 256
    adMovePrevious = 512
    adAddNew = 16778240
    adDelete = 16779264
    adUpdate = 16809984
End Enum

Public Enum ExecuteOptionEnum
    adOptionUnspecified = -1
    adExecuteNoRecords = 128
End Enum

Public Enum EditModeEnum
    adEditNone = 0
    adEditInProgress = 1
    adEditAdd = 2
    adEditDelete = 4
End Enum

Public Enum ObjectStateEnum
    adStateClosed = 0
    adStateOpen = 1
End Enum

Public Enum AffectEnum
    adAffectCurrent = 1
    adAffectGroup = 2
    adAffectAll = 3
End Enum

Public Enum ParameterDirectionEnum
    adParamUnknown = 0
    adParamInput = 1
    adParamOutput = 2
    adParamInputOutput = 3
    adParamReturnValue = 4
End Enum

Public Enum DataTypeEnum
    ''' <summary>
    ''' Only five of ADO's data types are declared here; ADO's DataTypeEnum has many more, such as
    ''' adInteger and adVarChar.
    ''' </summary>
    adEmpty = 0
    adDouble = 5
    adDate = 7
    adDBTimeStamp = 135
    adVarWChar = 202
End Enum

Public Enum EventReasonEnum
    adRsnAddNew = 1
    adRsnDelete = 2
    adRsnUpdate = 3
    adRsnUndoUpdate = 4
    adRsnUndoAddNew = 5
    adRsnUndoDelete = 6
    adRsnRequery = 7
    adRsnResynch = 8
    adRsnClose = 9
    adRsnMove = 10
    adRsnFirstChange = 11
End Enum

Public Enum EventStatusEnum
    adStatusOK = 1
    adStatusErrorsOccurred = 2
    adStatusCantDeny = 3
    adStatusCancel = 4
    adStatusUnwantedEvent = 5
End Enum
