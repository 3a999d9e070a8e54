Imports System.Data.SqlClient
Imports System.IO.Directory

Imports System
Imports ADODB
Partial Public Class FrmMDI
    Inherits System.Windows.Forms.Form


End Class
