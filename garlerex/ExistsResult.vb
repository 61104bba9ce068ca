Namespace Global

    'The answers of garlerex.DBExists, TableExists and ColumnExists.
    Public Enum ExistsResult
        [Error] = -1
        NotFound = 0
        Success = 1
    End Enum

End Namespace
