' Plain data holder for one database column's schema, filled through public fields.
Option Strict On
Option Explicit On

Namespace Database.Base

    Public Class ColumnSchema

        Public ColumnName As String = Nothing
        Public ColumnType As String = Nothing
        Public Length As Integer = Nothing
        Public IsNullable As Boolean = Nothing
        Public DefaultValue As String = Nothing
        Public IsIdentity As Boolean = Nothing
        ''' <summary>
        ''' Nullable, so unlike the other flags it can stay Nothing instead of False.
        ''' </summary>
        Public IsCaseSensitivity As Boolean? = Nothing

    End Class

End Namespace
