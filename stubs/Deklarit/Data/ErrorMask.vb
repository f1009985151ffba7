' Stand-in for Deklarit.Data.ErrorMask of the Deklarit runtime. The bits say which failures a
' ReadWriteCommand reports through its flags instead of throwing.
Namespace Deklarit.Data

    <Flags()> Public Enum ErrorMask As Integer
        None = 0
        NoRows = 1
        DupKey = 2
        ForeignKey = 4
    End Enum

End Namespace
