Option Strict On
Option Explicit On 


Imports Microsoft.Win32
Imports OpenNETCF.WindowsCE
Imports OpenNETCF.Windows.Forms
Imports OpenNETCF.Drawing
Imports OpenNETCF.Net.PocketOutlook
Imports InTheHand.WindowsMobile.PocketOutlook
Partial Public Class Form1
    Inherits System.Windows.Forms.Form


End Class
