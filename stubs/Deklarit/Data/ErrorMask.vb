' Stand-in for Deklarit.Data.ErrorMask of the Deklarit runtime. The bits say which failures a
' ReadWriteCommand reports through its flags instead of throwing. The callers in src/ name the
' "no rows is no error" bit under several spellings; each of them is kept here.
Namespace Deklarit.Data

    <Flags()> Public Enum ErrorMask As Integer
        None = 0
        NoRows = 1
        ZeroRows = 1
        NoMoreRows = 1
        NO_RECORDS = 1
        AllowNoRowsAffected = 1
        AllowZeroRowsChanged = 1
        NoDataFoundException = 1
        eReportIfNoRecordsAffected = 1
        DupKey = 2
        DuplicateKeyError = 2
        MaskDuplicates = 2
        ForeignKey = 4
        ForeignKeyError = 4
        MaskForeignKeyViolation = 4
    End Enum

End Namespace
