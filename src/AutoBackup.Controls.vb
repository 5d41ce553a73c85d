Imports System.Math
Imports System.Security
Imports System.Threading
Imports Microsoft.Win32
Imports System.Timers

Partial Public Class AutoBackup
    Inherits System.Windows.Forms.Form

#Region "Controls"

#End Region

End Class
