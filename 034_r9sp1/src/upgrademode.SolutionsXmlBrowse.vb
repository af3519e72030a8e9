' Handles the browse button on the upgrade form. It lets the user pick a solution.xml file, copies
' the web and report server names and ports from it into text boxes, and fills a combo box with
' folder IDs read from a FOLDERS.xml file beside it. On success it fills in defaults and enables
' the two group boxes that depend on these values. Status text is written in the language chosen
' in the combo box on the separate language form.
Imports System
Imports System.IO
Imports System.IO.Compression
Imports System.Xml
Imports System.Xml.Serialization
Imports System.text
Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports System.ComponentModel
Imports System.Management
Partial Public Class upgrademode
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The dialog result is not checked. On Cancel, FileName keeps the "*.xml" set just before,
    ''' which fails the solution.xml test and shows the error text.
    ''' </summary>
    Private Sub browseforsollutionsxml_Click(sender As System.Object, e As System.EventArgs) Handles browseforsollutionsxml.Click
        OpenFileDialog1.FileName = "*.xml"
        OpenFileDialog1.ShowDialog()
        solutionsxmltb.Text = OpenFileDialog1.FileName
        Try
            ' This is a case-sensitive substring test on the whole path, so a file named
            ' "Solution.xml" is rejected while "solution.xml.bak" passes.
            If solutionsxmltb.Text.Contains("solution.xml") Then
                Try
                    Dim mydoc As New XmlDocument()
                    ' With no resolver, loading does not fetch external DTDs or entities that the
                    ' document refers to.
                    mydoc.XmlResolver = Nothing
                    mydoc.Load(solutionsxmltb.Text)
                    Dim nodes As XmlNodeList = mydoc.GetElementsByTagName("component.web.servername")
                    ' If several matching elements exist, the last one's text wins. If none exist,
                    ' the text box keeps whatever it held before, including a value from an
                    ' earlier browse.
                    For Each elem As XmlElement In nodes
                        x3webservername.Text = elem.InnerText
                    Next
                    Dim nodes4 As XmlNodeList = mydoc.GetElementsByTagName("web.http.port")
                    For Each elem As XmlElement In nodes4
                        x3webserverport.Text = elem.InnerText
                    Next
                    Dim nodes2 As XmlNodeList = mydoc.GetElementsByTagName("component.report.servername")
                    For Each elem As XmlElement In nodes2
                        x3printservername.Text = elem.InnerText
                    Next
                    Dim nodes3 As XmlNodeList = mydoc.GetElementsByTagName("report.service.printport")
                    For Each elem As XmlElement In nodes3
                        x3printserverport.Text = elem.InnerText
                    Next
                    ' The fallbacks apply only when no element supplied a value and the box was
                    ' already empty.
                    If x3printservername.Text = "" Then
                        x3printservername.Text = Environment.MachineName
                    End If
                    If x3printserverport.Text = "" Then
                        x3printserverport.Text = "1890"
                    End If
                    ' Only these five exact strings produce a message; any other text leaves the
                    ' status label unchanged.
                    If language.languagecb.Text = "Français" Then
                        ToolStripStatusLabel1.Text = "Sage X3 chemin solution.xml confirmé."
                        Me.Update()
                    ElseIf language.languagecb.Text = "English" Then
                        ToolStripStatusLabel1.Text = "Sage X3 solution.xml path confirmed."
                        Me.Update()
                    ElseIf language.languagecb.Text = "Español" Then
                        ToolStripStatusLabel1.Text = "Sage X3 camino solution.xml confirmado."
                        Me.Update()
                    ElseIf language.languagecb.Text = "Português" Then
                        ToolStripStatusLabel1.Text = "Sage X3 caminho solution.xml confirmada."
                        Me.Update()
                    ElseIf language.languagecb.Text = "Deutsch" Then
                        ToolStripStatusLabel1.Text = "Sage X3 solution.xml Pfad bestätigt."
                        Me.Update()
                    End If
                    folderpcd.Enabled = True
                    Me.Update()

                    foldersxmltb.Text = solutionsxmltb.Text

                    ' Replace changes every occurrence in the path, not just the file name. For
                    ' example, C:\X3\solution.xml becomes C:\X3\FOLDERS.xml, but a folder named
                    ' solution.xml would be renamed too.
                    foldersxmltb.Text = foldersxmltb.Text.Replace("solution.xml", "FOLDERS.xml")
                    foldersxmltb.Refresh()
                    foldersxmltb.Update()
                    ' A failed load is swallowed here. Because Clear comes after Load, a failure
                    ' leaves the previous folder IDs in the combo box.
                    Try
                        Dim mydoc9 As New XmlDocument()
                        mydoc9.XmlResolver = Nothing
                        mydoc9.Load((foldersxmltb.Text))
                        Dim nodes9 As XmlNodeList = mydoc9.GetElementsByTagName("FOLDER")
                        poolaliascb.Items.Clear()
                        For Each elem As XmlElement In nodes9
                            poolaliascb.Items.Add(elem.GetAttribute("ID"))
                        Next
                    Catch ex As Exception

                    End Try
                    ' Removes the X3 folder ID so it cannot be chosen as the folder.
                    Try
                        poolaliascb.Items.Remove("X3")
                    Catch ex As Exception

                    End Try
                    Try
                        ' Setting index 0 on an empty list throws, and that exception is
                        ' swallowed, so an empty folder list leaves nothing selected.
                        poolaliascb.SelectedIndex = 0
                    Catch ex As Exception

                    End Try
                    poolaliasname.Text = "WSDEMOPRM"
                    ' This is not guarded: an empty language list throws here. The exception
                    ' reaches the outer handler, which shows the error message even though
                    ' solution.xml was already read.
                    langcbbox.SelectedIndex = 0
                    GroupBox1.Enabled = True
                    GroupBox2.Enabled = True
                    Me.Update()
                Catch ex As Exception
                    ' The rethrow sends any failure to the outer handler, so it shows the single
                    ' localized error message. Values already copied into the text boxes stay in
                    ' place.
                    Throw
                End Try
            Else

                If language.languagecb.Text = "Français" Then
                    ToolStripStatusLabel1.Text = "ERREUR: S'il vous plaît essayer de nouveau et accédez à solution.xml"
                    Me.Update()
                ElseIf language.languagecb.Text = "English" Then
                    ToolStripStatusLabel1.Text = "ERROR: Please try again and browse to solution.xml"
                    Me.Update()
                ElseIf language.languagecb.Text = "Español" Then
                    ToolStripStatusLabel1.Text = "ERROR: Por favor, inténtelo de nuevo y busque solution.xml"
                    Me.Update()
                ElseIf language.languagecb.Text = "Português" Then
                    ToolStripStatusLabel1.Text = "ERRO: Por favor, tente novamente e procure solution.xml"
                    Me.Update()
                ElseIf language.languagecb.Text = "Deutsch" Then
                    ToolStripStatusLabel1.Text = "ERROR: Bitte versuchen Sie es erneut und suchen Sie solution.xml"
                    Me.Update()
                End If
            End If
        Catch ex As Exception
            If language.languagecb.Text = "Français" Then
                ToolStripStatusLabel1.Text = "ERREUR: S'il vous plaît essayer de nouveau et accédez à solution.xml"
                Me.Update()
            ElseIf language.languagecb.Text = "English" Then
                ToolStripStatusLabel1.Text = "ERROR: Please try again and browse to solution.xml"
                Me.Update()
            ElseIf language.languagecb.Text = "Español" Then
                ToolStripStatusLabel1.Text = "ERROR: Por favor, inténtelo de nuevo y busque solution.xml"
                Me.Update()
            ElseIf language.languagecb.Text = "Português" Then
                ToolStripStatusLabel1.Text = "ERRO: Por favor, tente novamente e procure solution.xml"
                Me.Update()
            ElseIf language.languagecb.Text = "Deutsch" Then
                ToolStripStatusLabel1.Text = "ERROR: Bitte versuchen Sie es erneut und suchen Sie solution.xml"
                Me.Update()
            End If
        End Try
    End Sub

End Class
