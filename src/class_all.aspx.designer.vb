Option Strict On
Option Explicit On


Partial Public Class class_all
End Class
