Namespace POSReportClass
    ''' <summary>
    ''' Declared here with an empty body.
    ''' </summary>
    Public Class ClsInfo
    End Class

    ''' <summary>
    ''' Also declared with an empty body.
    ''' </summary>
    Public Class ClsCompareReceipt
    End Class
End Namespace
