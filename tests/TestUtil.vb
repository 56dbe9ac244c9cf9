Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Builds .DAT frames and drives the main window as a user would.</summary>
Public Module TestUtil
    ''' <summary>A5, SN, length (low byte first), check, date 2024-03-05, type, time 09:07:02.045, content, 5A.</summary>
    Public Function Frame(type As Byte, content As Byte(), Optional sn As Byte = 1, Optional ms As Integer = 32822045) As Byte()
        ' The length field counts the whole frame, which is 12 header bytes, the content and the
        ' closing 5A.
        Dim len As Integer = content.Length + 13
        ' Year 24 is shifted by 10, month 3 by 5 and day 5 added, so 24*1024 + 3*32 + 5 = 24677,
        ' which is stored high byte first.
        Dim date16 As Integer = (24 << 10) Or (3 << 5) Or 5
        ' The check byte at index 4 starts at 0, and ms is stored low byte first; the default
        ' 32822045 is 9*3600000 + 7*60000 + 2*1000 + 45, i.e. 09:07:02.045.
        Dim f As New List(Of Byte) From {&HA5, sn, CByte(len And &HFF), CByte(len >> 8), 0, CByte(date16 >> 8), CByte(date16 And &HFF), type,
            CByte(ms And &HFF), CByte((ms >> 8) And &HFF), CByte((ms >> 16) And &HFF), CByte(ms >> 24)}
        f.AddRange(content)
        f.Add(&H5A)
        Dim b As Byte() = f.ToArray()
        ' The check is computed over the full frame while its own byte is still 0, so the finished
        ' frame sums to FF.
        b(4) = LogParsing.GetSumCheckMod(b, b.Length)
        Return b
    End Function

    ''' <summary>A byte frame whose bytes sum to FF with the last byte as its check.</summary>
    Public Function WithSum(b As Byte()) As Byte()
        ' The byte is cleared first so the old check value does not enter the sum that replaces
        ' it.
        b(b.Length - 1) = 0
        b(b.Length - 1) = LogParsing.GetSumCheckMod(b, b.Length)
        Return b
    End Function

    Public Function NewFolder() As String
        ' Eight hex digits of a GUID keep the folders of separate tests and runs apart, and the
        ' folders are not deleted afterwards.
        Dim d As String = Path.Combine(Path.GetTempPath(), "rcutest_" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Directory.CreateDirectory(d)
        Return d
    End Function

    ''' <summary>Writes a file and dates it back by the given minutes.</summary>
    Public Function WriteOld(folder As String, name As String, data As Byte(), minutes As Integer) As String
        Dim p As String = Path.Combine(folder, name)
        File.WriteAllBytes(p, data)
        ' Backdating the write time makes the file look old to age-based scanning.
        File.SetLastWriteTime(p, Now.AddMinutes(-minutes))
        Return p
    End Function

    Friend ReadOnly Property Settings As Global.RCU_LogAgent_sqllite.My.MySettings
        Get
            Return Global.RCU_LogAgent_sqllite.My.MySettings.Default
        End Get
    End Property

    Public Function ShowForm(Optional folder As String = "") As RCU_Logviewer
        ' The folder setting is saved before the form is constructed and shown, and DoEvents then
        ' processes the messages pending from Show.
        Settings.FileDir = folder
        Settings.Save()
        Dim f As New RCU_Logviewer()
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    Public Function CallPrivate(target As Object, name As String, ParamArray args As Object()) As Object
        ' Only instance methods are found. An unknown name gives Nothing, which makes Invoke
        ' throw, and overloaded names make GetMethod throw AmbiguousMatchException.
        Return target.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(target, args)
    End Function

    ''' <summary>Answers the next modal dialog: types text into its first TextBox and presses its accept button.</summary>
    Public Sub AnswerNextDialog(owner As Form, Optional text As String = Nothing)
        ' A modal dialog blocks the caller, so this must be called before the action that opens
        ' it; the Windows Forms timer still ticks inside the dialog's message loop.
        Dim t As New Windows.Forms.Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms
                                   ' The owner and any form that is hidden or has no accept button
                                   ' are skipped, so the first visible dialog with one is
                                   ' answered.
                                   If f Is owner OrElse f.AcceptButton Is Nothing OrElse Not f.Visible Then Continue For
                                   ' The timer is stopped before the click so the answer is given
                                   ' only once.
                                   t.Stop()
                                   If text IsNot Nothing Then FindTextBox(f).Text = text
                                   f.AcceptButton.PerformClick()
                                   Return
                               Next
                           End Sub
        t.Start()
    End Sub

    Private Function FindTextBox(c As Control) As TextBox
        ' The search is depth-first in control order and returns the first TextBox found, or
        ' Nothing.
        For Each child As Control In c.Controls
            If TypeOf child Is TextBox Then Return child
            Dim t As TextBox = FindTextBox(child)
            If t IsNot Nothing Then Return t
        Next
        Return Nothing
    End Function

    ''' <summary>Pumps the form's messages until the condition holds or the time runs out.</summary>
    Public Function WaitFor(cond As Func(Of Boolean), Optional seconds As Integer = 20) As Boolean
        Dim until As Date = Now.AddSeconds(seconds)
        While Now < until
            If cond() Then Return True
            Application.DoEvents()
            Thread.Sleep(20)
        End While
        ' The condition is checked once more after the deadline, so one met during the last sleep
        ' still counts.
        Return cond()
    End Function

    Public Function MysqlRows(sql As String) As DataTable
        ' The connection string comes from a new LogParsing, and Using closes the connection once
        ' the table has been filled and returned.
        Using db As New DbExecutor(DbExecutor.DbTypeEnum.Mysql, New LogParsing().DbConnString)
            db.Open()
            Return db.ExecuteDataTable(sql)
        End Using
    End Function
End Module
