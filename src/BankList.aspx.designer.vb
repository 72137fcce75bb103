Option Strict On
Option Explicit On


Partial Public Class BankList

End Class
