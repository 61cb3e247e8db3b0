Namespace WELNONO
    '----------------------------------------------------------------------------------------------------------------------
    'ENUM          : enumPageQueryStrings
    'PURPOSE       : Positions in HdnPageQryStrVal ("MID|SCR|MPT|ACR"), counted from 1
    '----------------------------------------------------------------------------------------------------------------------
    Public Enum enumPageQueryStrings
        UNQMID = 1
        UNQSCRID = 2
        UNQMPGTYP = 3
        ACRNYM = 4
    End Enum

    '----------------------------------------------------------------------------------------------------------------------
    'ENUM          : SESS
    'PURPOSE       : Positions in HdnPageQryStrVal: the menu id logged in the audit, the screen id that prefixes
    '                the session keys
    '----------------------------------------------------------------------------------------------------------------------
    Public Enum SESS
        ScrName = 1
        TBName = 2
    End Enum

    '----------------------------------------------------------------------------------------------------------------------
    'MODULE        : modFRWGlobals
    'PURPOSE       : Global values of the screens
    '----------------------------------------------------------------------------------------------------------------------
    Public Module modFRWGlobals
        'The date format of the screens (the same as Global_asax.DateFormat)
        Public ReadOnly Property gc_strTTDateFrmat() As String
            Get
                Return Global_asax.DateFormat
            End Get
        End Property
    End Module
End Namespace
