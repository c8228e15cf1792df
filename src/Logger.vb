' Sets up one global Serilog logger that writes debug-level events to the console and to a daily
' rolling file. It also offers wrappers that prefix debug messages with a nesting number kept in
' logDepth. Each non-async DebugStart needs exactly one matching DebugEnd, or every later prefix
' is shifted.
Imports System.IO
Imports Serilog

Module Logger
    ''' <summary>
    ''' Shared by every Debug* method here; 0 means no DebugStart is open.
    ''' </summary>
    Public logDepth As Integer = 0

    Public Sub ConfigureSerilog(logDirectory As String)
        Try
            ' The file sink caps each file at 1073741824 bytes (1 GiB), starts a new file each day
            ' and keeps seven, while the console shows only the time.
            Log.Logger = New LoggerConfiguration() _
        .MinimumLevel.Debug() _
        .WriteTo.Console(Serilog.Events.LogEventLevel.Debug, "[{Timestamp:HH:mm:ss} {Level:u3}] {Message:lj}{NewLine}{Exception}") _
        .WriteTo.File(Path.Combine(logDirectory, "log.txt"), outputTemplate:="{Timestamp:yyyy-MM-dd HH:mm:ss.fff zzz} [{Level}] {Message:lj}{NewLine}{Exception}", fileSizeLimitBytes:=1073741824, rollingInterval:=RollingInterval.Day, retainedFileCountLimit:=7) _
        .CreateLogger()
            Log.Information("Application starting up.")
        Catch ex As Exception
            MessageBox.Show($"Impossible to define logger: {ex.Message}", "Error", Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Error)
            Application.Exit()
        End Try
    End Sub
    Public Sub CloseLog()
        ' Ensure the logger is properly disposed of.
        Log.CloseAndFlush()
    End Sub

    Public Sub DebugStart(message As String, Optional debugAsync As Boolean = False)
        If Not debugAsync Then
            ' Incremented before writing, so an outermost call prints "1. <STT>" and a third
            ' nested one prints "__3. <STT>".
            logDepth += 1
            Log.Debug($"{StrDup(logDepth - 1, "_")}{logDepth}. <STT> {message}")
        Else
            Log.Debug($"[ASYNC] <STT> {message}")
        End If
    End Sub
    Public Sub DebugEnd(message As String, Optional debugAsync As Boolean = False)
        If Not debugAsync Then
            ' Written before the decrement so the END line carries the same prefix as its STT
            ' line.
            Log.Debug($"{StrDup(logDepth - 1, "_")}{logDepth}. <END> {message}")
            logDepth -= 1
        Else
            Log.Debug($"[ASYNC] <END> {message}")
        End If
    End Sub
    Public Sub DebugStartHandler(message As String, Optional programmaticCall As Boolean = False)
        If programmaticCall Then
            DebugStart($"[Code Trigger] {message} ")
        Else
            ' The separator is printed at the outer depth before entering, and DebugEndHandler
            ' prints its separator after leaving, so both lines match.
            DebugLine()
            DebugStart($"[User Trigger] {message} ")
        End If
    End Sub
    Public Sub DebugEndHandler(message As String, Optional programmaticCall As Boolean = False)
        If programmaticCall Then
            DebugEnd($"[Code Trigger] {message} ")
        Else
            DebugEnd($"[User Trigger] {message} ")
            DebugLine()
        End If
    End Sub
    Public Sub DebugCall(message As String)
        ' Underscores are added only above depth 1, because at depth 0 the count logDepth - 1
        ' would be -1, which StrDup rejects.
        If logDepth > 1 Then
            Log.Debug($"{StrDup(logDepth - 1, "_")}{logDepth}. <CAL> {message}")
        Else
            Log.Debug($"{logDepth}. <CAL> {message}")
        End If
    End Sub
    Public Sub Debug(message As String)
        If logDepth > 1 Then
            Log.Debug($"{StrDup(logDepth - 1, "_")}{logDepth}. **** {message}")
        Else
            Log.Debug($"{logDepth}. **** {message}")
        End If
    End Sub
    Public Sub DebugLine()
        If logDepth > 1 Then
            Log.Debug($"{StrDup(logDepth - 1, "_")}{logDepth}. ------------------------------------------------------")
        Else
            Log.Debug($"{logDepth}. ------------------------------------------------------")
        End If
    End Sub
    Public Sub Info(message As String)
        Log.Information($"{message}")
    End Sub
    Public Sub Warn(message As String)
        Log.Warning($"{message}")
    End Sub
    Public Sub Err(message As String) ' Error
        Log.Error($"{message}")
    End Sub

End Module
