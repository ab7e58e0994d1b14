Imports Microsoft.Win32
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.IO
Imports System.Text
Imports System.Windows.Forms


Module modMain

    Private printFont As Font
    Private streamToPrint As StreamReader
    Private filePath As String
    Public regprinterjobcontrol As String = "Software\Adobe\Acrobat Distiller\PrinterJobControl"

    Public Sub Main()
        Dim exportfileName As String
        Dim pdffileName As String
        Dim inputfileName As String
        Dim tempdir As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\Temp\PELLAREL Tools"

        If Not System.IO.Directory.Exists(tempdir) Then
            System.IO.Directory.CreateDirectory(tempdir)
        End If

        If Not tempdir.EndsWith("\") Then tempdir = tempdir & "\"

        exportfileName = tempdir & "PELLARELAdobePDF_" & Now.ToString("yyyyMMddHHmmss")
        pdffileName = exportfileName & ".pdf"
        inputfileName = exportfileName & ".txt"


        Try


            ' The file is written as a single ASCII line with no newline and is closed before the
            ' reader opens it.
            Using fs As New FileStream(inputfileName, FileMode.Create)
                Dim info As Byte() = Encoding.ASCII.GetBytes("PELLAREL Adobe Test Print")
                ' Add some information to the file.
                fs.Write(info, 0, info.Length)
                fs.Close()
            End Using

            ' Create a file to read from
            streamToPrint = New StreamReader(inputfileName)
            Try



                ' Create the printer font
                printFont = New Font("Arial", 10)

                Dim pd As PrintDocument = New PrintDocument()
                AddHandler pd.PrintPage, AddressOf pd_PrintPage
                pd.PrinterSettings.PrinterName = "Adobe PDF"
                pd.PrinterSettings.PrintFileName = pdffileName
                pd.PrinterSettings.PrintToFile = False
                pd.DocumentName = pdffileName
                ' The job-control entry is written before Print so the output name is already in
                ' place when the job reaches the Adobe PDF printer.
                AdobePDFPrinterJobControlTestPrint(pdffileName)
                pd.Print()

            Finally
                ' Closing the reader here, even if Print throws, releases the text file so it can
                ' be deleted below.
                streamToPrint.Close()
            End Try

            ' Delete failures are ignored. Only the temporary text file is removed, and the PDF is
            ' left alone.
            Try
                If File.Exists(inputfileName) Then
                    File.Delete(inputfileName)
                End If
            Catch ex As Exception

            End Try
        Catch e As Exception
            ' Show error message
            MessageBox.Show(e.Message)
        End Try

    End Sub


    Public Sub pd_PrintPage(ByVal sender As Object, ByVal ev As PrintPageEventArgs)

        Dim linesPerPage As Single = 0
        Dim yPos As Single = 0
        Dim count As Integer = 0
        Dim leftMargin As Single = ev.MarginBounds.Left
        Dim topMargin As Single = ev.MarginBounds.Top
        Dim line As String = Nothing

        ' Calculate the number of lines per page.
        linesPerPage = ev.MarginBounds.Height / printFont.GetHeight(ev.Graphics)

        ' Print each line of the file.
        While count < linesPerPage
            ' The reader is shared module state and is not rewound, so each PrintPage call
            ' continues where the previous page stopped.
            line = streamToPrint.ReadLine()
            If line Is Nothing Then
                Exit While
            End If
            yPos = topMargin + (count * printFont.GetHeight(ev.Graphics))
            ev.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, New StringFormat())
            count += 1
        End While

        ' If more lines exist, print another page.
        If Not line Is Nothing Then
            ev.HasMorePages = True
        Else
            ev.HasMorePages = False
        End If
    End Sub

    

    ''' <summary>
    ''' Returns an empty string on any failure and never throws.
    ''' </summary>
    Public Function GetUserSID() As String
        Dim userSID As String = ""
        Try
            ' Use Environment.UserName to get the current user name.
            Dim account As New System.Security.Principal.NTAccount(Environment.UserName)
            'Input the user name here and it will return the SID.
            Dim sid As System.Security.Principal.SecurityIdentifier
            sid = CType(account.Translate(GetType(System.Security.Principal.SecurityIdentifier)), System.Security.Principal.SecurityIdentifier)
            userSID = sid.ToString

        Catch ex As Exception
        End Try
        Return userSID
    End Function

    Public Sub AdobePDFPrinterJobControlTestPrint(pdffileName As String)
        Dim userSID As String = GetUserSID()
        Dim rKey As RegistryKey
        ' An empty SID means the account lookup failed, so the current-user hive is used instead
        ' of HKEY_USERS\<SID>.
        If userSID = "" Then
            rKey = Registry.CurrentUser.OpenSubKey(regprinterjobcontrol, True)

            If rKey Is Nothing Then
                rKey = Registry.CurrentUser.CreateSubKey(regprinterjobcontrol, RegistryKeyPermissionCheck.Default)
            End If
            Using (rKey)
                ' After this you should be able to use rkey.SetValue("test", filename) to set any value you want.
                Dim currentProcess As Process = Process.GetCurrentProcess()
                ' get the associated print filename as a key name value...
                Dim exeName As String = currentProcess.MainModule.FileName
                Try
                    ' The value name is the full path of this executable and the data is the PDF
                    ' path. Write failures are ignored, so printing still goes ahead.
                    rKey.SetValue(exeName, pdffileName, RegistryValueKind.String)
                Catch ex As Exception
                    'SILENT
                End Try
            End Using
        Else
            rKey = Registry.Users.OpenSubKey(userSID & "\" & regprinterjobcontrol, True)

            If rKey Is Nothing Then
                rKey = Registry.Users.CreateSubKey(userSID & "\" & regprinterjobcontrol, RegistryKeyPermissionCheck.Default)
            End If
            Using (rKey)
                ' After this you should be able to use rkey.SetValue("test", filename) to set any value you want.
                Dim currentProcess As Process = Process.GetCurrentProcess()
                ' get the associated print filename as a key name value...
                Dim exeName As String = currentProcess.MainModule.FileName
                Try
                    rKey.SetValue(exeName, pdffileName, RegistryValueKind.String)
                Catch ex As Exception
                    'SILENT
                End Try
            End Using
        End If

    End Sub
End Module
