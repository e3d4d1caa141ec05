Option Explicit On 
Option Strict On

Imports C1.Win.C1FlexGrid
Imports DotNetMatrix

Partial Public Class MxCalcSE
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "

#End Region

End Class
