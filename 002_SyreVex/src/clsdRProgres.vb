''' <summary>
''' Results of the progress dialog dRProgres.
''' </summary>
Public Class clsdRProgres

    ''' <summary>
    ''' Values of dRProgres.CustomSet: its jobs set 0 when they finish and 1 when they are cancelled
    ''' or fail.
    ''' </summary>
    Public Enum CustomSet
        Complete = 0
        Stop_ = 1
    End Enum

End Class
