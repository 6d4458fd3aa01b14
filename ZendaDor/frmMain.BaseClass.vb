Imports DAO
Imports System.Data.OleDb
Imports System.Math
Imports System.Xml.XPath
Imports System.Runtime.InteropServices.Marshal

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

End Class
