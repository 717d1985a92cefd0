Imports System.Data.Common
Imports System.Data.SqlClient
Imports Microsoft.WindowsCE.Forms
Imports OpenNETCF.Windows.Forms
Imports OpenNETCF.Drawing.Imaging
Imports OpenNETCF.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer
#End Region


End Class
