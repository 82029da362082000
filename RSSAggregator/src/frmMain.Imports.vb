Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Drawing.Printing
Imports System.Threading

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

End Class
