Partial Public Class interpretresults

End Class
