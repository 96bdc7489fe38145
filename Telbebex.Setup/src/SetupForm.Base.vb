Imports System.Drawing.Drawing2D

Imports Telbebex.Controls
Imports Telbebex.CommonLibrary.Language
Imports Telbebex.DatabasePrivileges
Imports Telbebex.CommonLibrary.LogOperations
Imports Telbebex.Common
Imports Microsoft.Win32


Partial Public Class SetupForm
    Inherits Telbebex.Controls.MIForm

End Class
