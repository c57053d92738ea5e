''' <summary>
''' Declares shared constants and enumerations for database calls, with no executable logic. Most
''' enumerations that hold only single-bit values act as flag sets combined with Or and tested with
''' And. Several enumerations give two names the same value, so converting a value back to its name
''' cannot tell those names apart.
''' </summary>
Module DatabaseConstants

    ''' <summary>
    ''' DAOMode and SERVERMode are two distinct Short values for picking a mode; nothing here reads
    ''' them.
    ''' </summary>
    Public Const DAOMode As Short = 1
    Public Const SERVERMode As Short = 2
    ''' <summary>
    ''' The leading semicolon lets this fragment be appended directly after another
    ''' connection-string part.
    ''' </summary>
    Public Const dbLangGeneral As String = ";LANGID=0x0409;CP=1252;COUNTRY=0"
    Public Const dbOpenForceClient As Short = 32

    ''' <summary>
    ''' Some names share a value: dbSortGeneral and dbSortPDXIntl are both &amp;H409, dbSortNorwdan
    ''' and dbSortPDXNor are both &amp;H406, and dbSortPDXSwe and dbSortSwedFin are both &amp;H41D.
    ''' Calling ToString on &amp;H409 therefore returns only one of those names.
    ''' </summary>
    Enum CollatingOrderEnum
        dbSortNeutral = &H400
        dbSortArabic = &H401
        dbSortCyrillic = &H419
        dbSortCzech = &H405
        dbSortDutch = &H413
        dbSortGeneral = &H409
        dbSortGreek = &H408
        dbSortHebrew = &H40D
        dbSortHungarian = &H40E
        dbSortIcelandic = &H40F
        dbSortNorwdan = &H406
        dbSortPDXIntl = &H409
        dbSortPDXNor = &H406
        dbSortPDXSwe = &H41D
        dbSortPolish = &H415
        dbSortSpanish = &H40A
        dbSortSwedFin = &H41D
        dbSortTurkish = &H41F
        dbSortJapanese = &H411
        dbSortChineseSimplified = &H804
        dbSortChineseTraditional = &H404
        dbSortKorean = &H412
        dbSortThai = &H41E
        dbSortSlovenian = &H424
        ''' <summary>
        ''' Minus one lies outside the hexadecimal range used above, so it cannot collide with a
        ''' real sort value.
        ''' </summary>
        dbSortUndefined = -1
    End Enum

    Enum CommitTransOptionsEnum
        dbForceOSFlush = 1
    End Enum

    Enum CursorDriverEnum
        dbUseDefaultCursor = -1
        dbUseODBCCursor = 1
        dbUseServerCursor = 2
        dbUseClientBatchCursor = 3
        dbUseNoCursor = 4
    End Enum

    Enum DataTypeEnum
        dbBoolean = 1
        dbByte = 2
        dbInteger = 3
        dbLong = 4
        dbCurrency = 5
        dbSingle = 6
        dbDouble = 7
        dbDate = 8
        dbBinary = 9
        dbText = 10
        dbLongBinary = 11
        dbMemo = 12
        dbGUID = 15
        dbBigInt = 16
        dbVarBinary = 17
        dbChar = 18
        dbNumeric = 19
        dbDecimal = 20
        dbFloat = 21
        dbTime = 22
        dbTimeStamp = 23
    End Enum

    Enum DatabaseTypeEnum
        dbVersion10 = 1
        dbEncrypt = 2
        dbDecrypt = 4
        dbVersion11 = 8
        dbVersion20 = 16
        dbVersion30 = 32
        dbVersion40 = 64
    End Enum

    Enum DriverPromptEnum
        dbDriverPrompt = 2
        dbDriverNoPrompt = 1
        dbDriverComplete = 0
        dbDriverCompleteRequired = 3
    End Enum

    ''' <summary>
    ''' Every member except dbEditNone is a distinct power of two, so the nonzero modes can be
    ''' combined and tested with And.
    ''' </summary>
    Enum EditModeEnum
        dbEditNone = 0
        dbEditInProgress = 1
        dbEditAdd = 2
        dbEditChanged = 4
        dbEditDeleted = 8
        dbEditNew = 16
    End Enum

    ''' <summary>
    ''' dbFixedField and dbDescending share the value 1, so a bitwise test cannot tell them apart.
    ''' </summary>
    Enum FieldAttributeEnum
        dbFixedField = 1
        dbVariableField = 2
        dbAutoIncrField = &H10
        dbUpdatableField = &H20
        dbSystemField = &H2000
        ''' <summary>
        ''' As an Integer, -32768 has bit 15 and every higher bit set, so Or-ing it into another
        ''' attribute value sets all of those bits.
        ''' </summary>
        dbHyperlinkField = -32768
        dbDescending = 1
    End Enum

    Enum IdleEnum
        dbFreeLocks = 1
        dbRefreshCache = 8
    End Enum

    Enum LockTypeEnum
        dbPessimistic = 2
        dbOptimistic = 3
        dbOptimisticValue = 1
        dbOptimisticBatch = 5
    End Enum

    Enum ParameterDirectionEnum
        dbParamInput = 1
        dbParamOutput = 2
        dbParamInputOutput = 3
        dbParamReturnValue = 4
    End Enum

    ''' <summary>
    ''' Several names overlap. dbSecCreate and dbSecDBCreate are both 1, and dbSecReadDef and
    ''' dbSecDBExclusive are both 4. Composite values contain other bits: dbSecWriteDef
    ''' (&amp;H1000C) And dbSecReadDef gives 4, which is nonzero.
    ''' </summary>
    Enum PermissionEnum
        dbSecNoAccess = 0
        ''' <summary>
        ''' &amp;HFFFFF covers every bit of every other member here, so Or-ing any member into it
        ''' leaves it unchanged.
        ''' </summary>
        dbSecFullAccess = &HFFFFF
        dbSecDelete = &H10000
        dbSecReadSec = &H20000
        dbSecWriteSec = &H40000
        dbSecWriteOwner = &H80000
        dbSecDBCreate = 1
        dbSecDBOpen = 2
        dbSecDBExclusive = 4
        dbSecDBAdmin = 8
        dbSecCreate = 1
        dbSecReadDef = 4
        dbSecWriteDef = &H1000C
        dbSecRetrieveData = &H14
        dbSecInsertData = &H20
        dbSecReplaceData = &H40
        dbSecDeleteData = &H80
    End Enum

    Enum QueryDefStateEnum
        dbQPrepare = 1
        dbQUnprepare = 2
    End Enum

    ''' <summary>
    ''' The values step by &amp;H10 and dbQSelect is zero, so compare a query type with = rather
    ''' than And; for example, dbQUpdate And dbQDelete is &amp;H20, which is nonzero.
    ''' </summary>
    Enum QueryDefTypeEnum
        dbQSelect = 0
        dbQProcedure = &HE0
        dbQAction = &HF0
        dbQCrosstab = &H10
        dbQDelete = &H20
        dbQUpdate = &H30
        dbQAppend = &H40
        dbQMakeTable = &H50
        dbQDDL = &H60
        dbQSQLPassThrough = &H70
        dbQSetOperation = &H80
        dbQSPTBulk = &H90
        dbQCompound = &HA0
    End Enum

    Enum RecordStatusEnum
        dbRecordUnmodified = 0
        dbRecordModified = 1
        dbRecordNew = 2
        dbRecordDeleted = 3
        dbRecordDBDeleted = 4
    End Enum

    ''' <summary>
    ''' Each member is a single bit, so options combine freely; for example, dbReadOnly Or
    ''' dbForwardOnly equals &amp;H104.
    ''' </summary>
    Enum RecordsetOptionEnum
        dbDenyWrite = &H1
        dbDenyRead = &H2
        dbReadOnly = &H4
        dbAppendOnly = &H8
        dbInconsistent = &H10
        dbConsistent = &H20
        dbSQLPassThrough = &H40
        dbFailOnError = &H80
        dbForwardOnly = &H100
        dbSeeChanges = &H200
        dbRunAsync = &H400
        dbExecDirect = &H800
    End Enum

    Enum RecordsetTypeEnum
        dbOpenTable = 1
        dbOpenDynaset = 2
        dbOpenSnapshot = 4
        dbOpenForwardOnly = 8
        dbOpenDynamic = &H10
    End Enum

    Enum RelationAttributeEnum
        dbRelationUnique = 1
        dbRelationDontEnforce = 2
        dbRelationInherited = 4
        dbRelationUpdateCascade = &H100
        dbRelationDeleteCascade = &H1000
        dbRelationLeft = &H1000000
        dbRelationRight = &H2000000
    End Enum

    Enum ReplicaTypeEnum
        dbRepMakeReadOnly = 2
        dbRepMakePartial = 1
    End Enum

    ''' <summary>
    ''' These values are separate option identifiers with gaps between them, not flags, so they
    ''' should not be combined.
    ''' </summary>
    Enum SetOptionEnum
        dbPageTimeout = 6
        dbLockRetry = 57
        dbMaxBufferSize = 8
        dbUserCommitSync = 58
        dbImplicitCommitSync = 59
        dbExclusiveAsyncDelay = 60
        dbSharedAsyncDelay = 61
        dbMaxLocksPerFile = 62
        dbLockDelay = 63
        dbRecycleLVs = 65
        dbFlushTransactionTimeout = 66
    End Enum

    Enum SynchronizeTypeEnum
        dbRepExportChanges = 1
        dbRepImportChanges = 2
        dbRepImpExpChanges = 4
        dbRepSyncInternet = 16
    End Enum

    Enum TableDefAttributeEnum
        dbAttachExclusive = &H10000
        dbAttachSavePWD = &H20000
        ''' <summary>
        ''' The hexadecimal literal &amp;H80000002 is a negative Integer, so this flag sets the sign
        ''' bit as well as bit 1.
        ''' </summary>
        dbSystemObject = &H80000002
        dbAttachedTable = &H40000000
        ''' <summary>
        ''' 536870912 written in decimal equals &amp;H20000000, a single bit that does not overlap
        ''' the other attachment flags.
        ''' </summary>
        dbAttachedODBC = 536870912
        dbHiddenObject = 1
    End Enum

    Enum UpdateCriteriaEnum
        dbCriteriaKey = 1
        dbCriteriaModValues = 2
        dbCriteriaAllCols = 4
        dbCriteriaTimestamp = 8
        dbCriteriaDeleteInsert = &H10
        dbCriteriaUpdate = &H20
    End Enum

    Enum UpdateTypeEnum
        dbUpdateBatch = 4
        dbUpdateRegular = 1
        dbUpdateCurrentRecord = 2
    End Enum

    Enum WorkspaceTypeEnum
        dbUseODBC = 1
        dbUseJet = 2
    End Enum

End Module
