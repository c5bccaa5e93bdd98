Imports System

Partial Public Class frmAbout

    ''' <summary>
    ''' InitializeComponent must run here, before Load fires, so txtInfo exists when the handler
    ''' writes to it.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Replaces any text the designer gave txtInfo.
    ''' </summary>
    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A doubled vbNewLine leaves a blank line between text blocks.
        txtInfo.Text = "Author: John Sample" & vbNewLine & _
                        "E-mail: john@samplesoft.example" & vbNewLine & vbNewLine & _
                        "(C)1999-2003 Samplesoft Co., Ltd." & vbNewLine & _
                        "Website: http://www.samplesoft.example" & vbNewLine & _
                        "1 Sample Road, Sample District, Sample City." & vbNewLine & _
                        "Tel:+000-000-0000#0, Mobile:+000-000-0000" & vbNewLine & vbNewLine & _
 "Warning: This program is protected by" & vbNewLine & _
 "copyright law and international." & vbNewLine & _
 "Unauthorize reproduction or distribution of this" & vbNewLine & _
 "program, or any portion of it, may result in" & vbNewLine & _
 "severe civil and criminal penaties, and will" & vbNewLine & _
 "be prosecuted to the maximum exten possible" & vbNewLine & _
 "under law."
    End Sub
End Class
