Imports System.Diagnostics
Imports System.IO
Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the parts' forms as a person would: points the stand-ins at a test data folder, pumps
''' the UI thread until a condition holds, and answers the modal boxes a job opens.
''' </summary>
Public Module Ui

    ''' <summary>Points the stand-ins at a fresh copy of tests/data/name.</summary>
    Public Function UseData(ByVal name As String) As String
        Dim source = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", name)
        Dim dir = Path.Combine(Path.GetTempPath(), "device-data-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        For Each file In Directory.GetFiles(source)
            System.IO.File.Copy(file, Path.Combine(dir, Path.GetFileName(file)))
        Next
        Environment.SetEnvironmentVariable("DEVICE_DATA", dir)
        Return dir
    End Function

    ''' <summary>Pumps the UI thread until the condition holds; False after the timeout.</summary>
    Public Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal timeoutMs As Integer = 5000) As Boolean
        Dim watch = Stopwatch.StartNew()
        While Not condition()
            If watch.ElapsedMilliseconds > timeoutMs Then Return False
            Application.DoEvents()
            System.Threading.Thread.Sleep(10)
        End While
        Return True
    End Function

    ''' <summary>Runs the action (which opens modal boxes) and answers each box that opens with
    ''' answer(form, text); returns the texts of the boxes in order.</summary>
    Public Function Answering(ByVal action As Action, Optional ByVal answer As Func(Of Form, String, DialogResult) = Nothing) As List(Of String)
        Dim texts As New List(Of String)
        Dim seen As New HashSet(Of Form)
        For Each f As Form In Application.OpenForms
            seen.Add(f)
        Next
        Dim timer As New Timer()
        timer.Interval = 50
        AddHandler timer.Tick,
            Sub()
                Dim open As New List(Of Form)
                For Each f As Form In Application.OpenForms
                    open.Add(f)
                Next
                For Each f In open
                    If seen.Contains(f) OrElse Not f.Visible OrElse Not f.Modal Then Continue For
                    seen.Add(f)
                    Dim text = BoxText(f)
                    texts.Add(text)
                    Dim result = If(answer Is Nothing, DialogResult.OK, answer(f, text))
                    If result <> DialogResult.None Then f.DialogResult = result
                Next
            End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Stop()
            timer.Dispose()
        End Try
        Return texts
    End Function

    ''' <summary>The message of a message box, else the form's caption.</summary>
    Public Function BoxText(ByVal f As Form) As String
        Dim field = f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
        Return If(field IsNot Nothing, CStr(field.GetValue(f)), f.Text)
    End Function

    ''' <summary>Reads a field of a part's form, public or not (a WithEvents field is a property).</summary>
    Public Function Field(Of T)(ByVal owner As Object, ByVal name As String) As T
        Dim flags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.IgnoreCase
        Dim info = owner.GetType().GetField(name, flags)
        If info Is Nothing Then Return CType(owner.GetType().GetProperty(name, flags).GetValue(owner, Nothing), T)
        Return CType(info.GetValue(owner), T)
    End Function

    ''' <summary>Calls a method of a part's form, public or not.</summary>
    Public Function [Call](ByVal owner As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Dim info = owner.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.IgnoreCase)
        Return info.Invoke(owner, args)
    End Function
End Module

''' <summary>Collects what the stand-ins trace (vibrator, lights, ...) during a test.</summary>
Public Class TraceLog
    Inherits TraceListener
    Public ReadOnly Lines As New List(Of String)
    Public Sub New()
        Trace.Listeners.Add(Me)
    End Sub
    Public Overrides Sub Write(ByVal message As String)
        Lines.Add(message)
    End Sub
    Public Overrides Sub WriteLine(ByVal message As String)
        Lines.Add(message)
    End Sub
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Trace.Listeners.Remove(Me)
        MyBase.Dispose(disposing)
    End Sub
End Class
