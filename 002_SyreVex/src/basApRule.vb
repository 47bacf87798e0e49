''' <summary>
''' Input rules of the settings dialogs.
''' </summary>
Public Class basApRule

    ''' <summary>
    ''' PF_KEYPRESS's first argument: 3 accepts a number with a decimal point, as a border width
    ''' needs.
    ''' </summary>
    Public Enum CS_FORMAT
        DbCs03 = 3
    End Enum

End Class
