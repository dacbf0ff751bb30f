' Runs long-lived worker threads that poll shared Boolean flags every 50 ms and pass work to
' RDReportCommon.Controller.RDControl. The formats, properties and trees threads each run one
' update when their GoOn flag is set. Two further threads drain first-in first-out queues of
' element-change requests filled by SetElementInformation and SetElementInformationBackground.
' Callers set the matching delegate, call the Init method, and then raise GoOn flags or enqueue
' changes. Suspend and Restore pause the flag-driven work, Stop raises interrupt flags, and
' Stopped reports when every started thread has confirmed its exit. One shared object is reached
' through Instance.
#Region "Imports"
Option Explicit On
Option Strict On

Imports System.Threading
Imports com.sap.bi.et.common.appl
#End Region

Public Class RDThreadController


    ' for updating Formats
    Private mFormatsThread As Thread
    ''' <summary>
    ''' Passed to UpdateFormatsThreaded on each pass. If it is not set before GoOnFormats is raised,
    ''' the pass only logs a failure.
    ''' </summary>
    Private mDelegUpdateFormats As DelegUpdateFormats
    ''' <summary>
    ''' Request flag written by callers and cleared by the worker. Several requests made before the
    ''' worker wakes collapse into a single update.
    ''' </summary>
    Private mGoOnFormats As Boolean = False
    Private mInterruptFormats As Boolean = False
    Private mSuspendFormats As Boolean = False
    ''' <summary>
    ''' Set by the worker itself as its last step and read by Stopped. Init resets it.
    ''' </summary>
    Private mInterruptFormatsConfirmed As Boolean = False


    ' for updating all Properties
    Private mPropertiesThread As Thread
    Private mDelegUpdateProperties As DelegUpdateProperties
    Private mGoOnProperties As Boolean = False
    Private mInterruptProperties As Boolean = False
    Private mSuspendProperties As Boolean = False
    Private mInterruptPropertiesConfirmed As Boolean = False

    ' for updating Trees
    Private mTreesThread As Thread
    Private mDelegUpdateTrees As DelegUpdateTrees
    Private mGoOnTrees As Boolean = False
    Private mInterruptTrees As Boolean = False
    Private mSuspendTrees As Boolean = False
    Private mInterruptTreesConfirmed As Boolean = False

    ' for OnElementChanged
    Private mOnElementChangedThread As Thread
    ''' <summary>
    ''' Second consumer for the background queue, running at lower priority than the main
    ''' OnElementChanged thread.
    ''' </summary>
    Private mOnElementChangedThreadBackground As Thread
    Private mDelegOnElementChanged As DelegOnElementChanged
    Private mInterruptOnElementChanged As Boolean = False
    Private mSuspendOnElementChanged As Boolean = False
    Private mInterruptOnElementChangedConfirmed As Boolean = False
    Private mInterruptOnElementChangedBackgroundConfirmed As Boolean = False
    ''' <summary>
    ''' Despite the name, this is used first-in first-out: producers append, and the worker removes
    ''' index 0. Both sides lock on the list itself.
    ''' </summary>
    Private mElementInformationStack As New ArrayList
    Private mElementInformationStackBackground As New ArrayList

    ''' <summary>
    ''' Captures the arguments of one queued change so they can be replayed later on a worker
    ''' thread.
    ''' </summary>
    Private Class ElementInformation
        Friend mRedrawNeccessary As RDCommon.RedrawMode
        Friend mElement As IRD_Element
        Friend mCommand As RDCommandObject

        Public Sub New(ByVal redrawNeccessary As RDCommon.RedrawMode, ByVal iElement As IRD_Element, ByVal iCommand As RDCommandObject)
            mRedrawNeccessary = redrawNeccessary
            mElement = iElement
            mCommand = iCommand
        End Sub
    End Class


#Region "Formats Thread"
    ''' <summary>
    ''' Clears both interrupt flags before starting, so the thread can be started again after Stop.
    ''' Each call creates a new thread. IsBackground means the process can exit without waiting for
    ''' it.
    ''' </summary>
    Public Sub InitFormatsThread()
        mInterruptFormats = False
        mInterruptFormatsConfirmed = False
        mFormatsThread = New Thread(AddressOf RunFormatsUpdate)
        mFormatsThread.Name = "ReportDesigner Formats"
        mFormatsThread.IsBackground = True
        mFormatsThread.Priority = ThreadPriority.BelowNormal
        mFormatsThread.Start()
    End Sub

    Private Sub RunFormatsUpdate()
        Try
            Do
                ' The flag is cleared before the update runs, so a request raised during the
                ' update triggers one more pass. While suspended, the request stays pending rather
                ' than being dropped.
                If mGoOnFormats And Not mSuspendFormats Then
                    mGoOnFormats = False
                    If RDCommon.SuppressEvents Then Log.Push(Log.Level.Warning, "Thread: Suppressed?", Nothing)
                    If Not mDelegUpdateFormats Is Nothing Then
                        RDReportCommon.Controller.RDControl.UpdateFormatsThreaded(mDelegUpdateFormats)
                    Else
                        Log.Debug.Fail("Deleg Formats is Nothing", "")
                    End If
                Else
                    ' The interrupt is seen only in the idle branch. A pending, unsuspended
                    ' request is therefore processed before the thread exits.
                    If mInterruptFormats Then Exit Do
                    Thread.Sleep(50)
                End If
            Loop
        Catch ex As Exception
            Log.Push(Log.Level.Minor, "Formats Thrad abort", Nothing)
            If Not mInterruptFormats Then
                Log.Debug.Exception(ex, "Main exception in Formats Thread")
            End If
        End Try
        ' Reached after both a normal exit and an exception, so Stopped does not wait forever on a
        ' crashed thread.
        mInterruptFormatsConfirmed = True
    End Sub


    Public WriteOnly Property DelegForUpdateFormats() As DelegUpdateFormats
        Set(ByVal Value As DelegUpdateFormats)
            mDelegUpdateFormats = Value
        End Set
    End Property

    Public WriteOnly Property GoOnFormats() As Boolean
        Set(ByVal Value As Boolean)
            mGoOnFormats = Value
        End Set
    End Property
#End Region

#Region "Properties Thread"
    Public Sub InitPropertiesThread()
        mInterruptProperties = False
        mInterruptPropertiesConfirmed = False
        mPropertiesThread = New Thread(AddressOf RunPropertiesUpdate)
        mPropertiesThread.Name = "ReportDesigner Properties"
        mPropertiesThread.IsBackground = True
        mPropertiesThread.Priority = ThreadPriority.Normal
        mPropertiesThread.Start()
    End Sub

    ''' <summary>
    ''' Same polling scheme as the formats thread, but at normal priority and without the extra
    ''' abort log entry.
    ''' </summary>
    Private Sub RunPropertiesUpdate()
        Try
        Do
            If mGoOnProperties And Not mSuspendProperties Then
                mGoOnProperties = False
                If RDCommon.SuppressEvents Then Log.Push(Log.Level.Warning, "Thread: Suppressed?", Nothing)
                If Not mDelegUpdateProperties Is Nothing Then
                    RDReportCommon.Controller.RDControl.UpdatePropertiesThreaded(mDelegUpdateProperties)
                Else
                    Log.Debug.Fail("Deleg Properties is Nothing", "")
                End If
            Else
                If mInterruptProperties Then Exit Do
                Thread.Sleep(50)
            End If
        Loop
        Catch ex As Exception
            If Not mInterruptProperties Then
                Log.Debug.Exception(ex, "Main exception in Properties Thread")
            End If
        End Try
        mInterruptPropertiesConfirmed = True
    End Sub

    Public WriteOnly Property DelegForUpdateProperties() As DelegUpdateProperties
        Set(ByVal Value As DelegUpdateProperties)
            mDelegUpdateProperties = Value
        End Set
    End Property

    Public WriteOnly Property GoOnProperties() As Boolean
        Set(ByVal Value As Boolean)
            mGoOnProperties = Value
        End Set
    End Property
#End Region

#Region "Tree Update Thread"
    Public Sub InitTreesThread()
        mInterruptTrees = False
        mInterruptTreesConfirmed = False
        mTreesThread = New Thread(AddressOf RunTreesUpdate)
        mTreesThread.Name = "ReportDesigner Trees"
        mTreesThread.IsBackground = True
        mTreesThread.Priority = ThreadPriority.BelowNormal
        mTreesThread.Start()
    End Sub

    ''' <summary>
    ''' Unlike the formats and properties threads, the flag is cleared after the call returns. A
    ''' request raised while the update runs is therefore absorbed into that pass.
    ''' </summary>
    Private Sub RunTreesUpdate()
        Do
            If mGoOnTrees And Not mSuspendTrees Then
                If RDCommon.SuppressEvents Then Log.Push(Log.Level.Warning, "Thread: Suppressed?", Nothing)
                If Not mDelegUpdateTrees Is Nothing Then
                    RDReportCommon.Controller.RDControl.Invoke(mDelegUpdateTrees)
                Else
                    Log.Debug.Fail("Deleg Trees is Nothing", "")
                End If
                mGoOnTrees = False
            Else
                If mInterruptTrees Then Exit Do
                Thread.Sleep(50)
            End If
        Loop
        mInterruptTreesConfirmed = True
    End Sub

    Public WriteOnly Property DelegForUpdateTrees() As DelegUpdateTrees
        Set(ByVal Value As DelegUpdateTrees)
            mDelegUpdateTrees = Value
        End Set
    End Property

    Public WriteOnly Property GoOnTrees() As Boolean
        Set(ByVal Value As Boolean)
            mGoOnTrees = Value
        End Set
    End Property
#End Region

#Region "OnElementChanged Thread"
    Public Sub InitOnElementChangedThread()
        mInterruptOnElementChanged = False
        mInterruptOnElementChangedConfirmed = False
        mInterruptOnElementChangedBackgroundConfirmed = False
        mOnElementChangedThread = New Thread(AddressOf RunOnElementChanged1)
        mOnElementChangedThread.Name = "ReportDesigner OnElementChanged 1"
        mOnElementChangedThread.IsBackground = True
        mOnElementChangedThread.Priority = ThreadPriority.Normal
        mOnElementChangedThread.Start()

        mOnElementChangedThreadBackground = New Thread(AddressOf RunOnElementChangedBackground)
        mOnElementChangedThreadBackground.Name = "ReportDesigner OnElementChanged Background"
        mOnElementChangedThreadBackground.IsBackground = True
        mOnElementChangedThreadBackground.Priority = ThreadPriority.BelowNormal
        mOnElementChangedThreadBackground.Start()
    End Sub

    ''' <summary>
    ''' Handles at most one queued item per 50 ms cycle, so a queue of 10 items takes about half a
    ''' second to drain. This thread does not check mSuspendOnElementChanged. Only SuppressEvents
    ''' holds back processing, and items stay queued meanwhile.
    ''' </summary>
    Private Sub RunOnElementChanged1()
        Do
            If RDCommon.SuppressEvents Then
                Log.Push(Log.Level.Warning, "Thread: Suppressed: RunOnElementChanged skipped", Nothing)
            ElseIf mElementInformationStack.Count > 0 Then
                Try
                    Dim lElementInformation As ElementInformation = Nothing

                    ' The lock covers only the dequeue, not the callback, so producers are not
                    ' blocked while a change is processed.
                    SyncLock mElementInformationStack
                        lElementInformation = DirectCast(mElementInformationStack.Item(0), ElementInformation)
                        mElementInformationStack.RemoveAt(0)
                    End SyncLock

                    If Not lElementInformation Is Nothing Then
                        RDReportCommon.Controller.RDControl.OnElementChangedThreaded(mDelegOnElementChanged, lElementInformation.mRedrawNeccessary, lElementInformation.mElement, lElementInformation.mCommand)
                    End If
                Catch ex As Exception
                    Log.Debug.Exception(ex, "§§ OnElementChange Exception")
                End Try
            End If

            If mElementInformationStack.Count = 0 Then
            End If
            ' The interrupt is checked every cycle even when items remain, so anything still
            ' queued at Stop is abandoned.
            If mInterruptOnElementChanged Then Exit Do
            Thread.Sleep(50)
        Loop
        mInterruptOnElementChangedConfirmed = True
    End Sub

    Private Sub RunOnElementChangedBackground()
        Do
            ' Unlike the main queue thread, this consumer honours Suspend, leaving items queued
            ' until Restore.
            If Not mSuspendOnElementChanged Then
                If RDCommon.SuppressEvents Or mSuspendOnElementChanged Then
                    Log.Push(Log.Level.Warning, "Thread: Suppressed: RunOnElementChanged skipped", Nothing)
                ElseIf mElementInformationStackBackground.Count > 0 Then
                    Try
                        Dim lElementInformation As ElementInformation = Nothing

                        SyncLock mElementInformationStackBackground
                            lElementInformation = DirectCast(mElementInformationStackBackground.Item(0), ElementInformation)
                            mElementInformationStackBackground.RemoveAt(0)
                        End SyncLock

                        If Not lElementInformation Is Nothing Then
                            RDReportCommon.Controller.RDControl.OnElementChangedThreaded(mDelegOnElementChanged, lElementInformation.mRedrawNeccessary, lElementInformation.mElement, lElementInformation.mCommand)
                        End If
                    Catch ex As Exception
                        Log.Debug.Exception(ex, "§§ OnElementChange Exception")
                    End Try
                End If
            End If

            If mInterruptOnElementChanged Then Exit Do
            Thread.Sleep(50)
        Loop
        ' Stopped needs both this flag and the main thread's flag before it reports the pair as
        ' finished.
        mInterruptOnElementChangedBackgroundConfirmed = True
    End Sub

    Public WriteOnly Property DelegForOnElementChanged() As DelegOnElementChanged
        Set(ByVal Value As DelegOnElementChanged)
            mDelegOnElementChanged = Value
        End Set
    End Property

    ''' <summary>
    ''' While SuppressEvents is true, changes are discarded rather than deferred.
    ''' </summary>
    Public Sub SetElementInformation(ByVal redrawNeccessary As RDCommon.RedrawMode, ByVal iElement As IRD_Element, ByVal iCommand As RDCommandObject)
        If RDCommon.SuppressEvents() Then Exit Sub
        SyncLock mElementInformationStack
            mElementInformationStack.Add(New ElementInformation(redrawNeccessary, iElement, iCommand))
        End SyncLock
    End Sub

    Public Sub SetElementInformationBackground(ByVal redrawNeccessary As RDCommon.RedrawMode, ByVal iElement As IRD_Element, ByVal iCommand As RDCommandObject)
        If RDCommon.SuppressEvents() Then Exit Sub
        SyncLock mElementInformationStackBackground
            mElementInformationStackBackground.Add(New ElementInformation(redrawNeccessary, iElement, iCommand))
        End SyncLock
    End Sub
#End Region

    ''' <summary>
    ''' Only sets flags. An update already running completes, and pending GoOn requests and queued
    ''' items are kept for Restore.
    ''' </summary>
    Public Sub Suspend()
        mSuspendTrees = True
        mSuspendProperties = True
        mSuspendFormats = True
        mSuspendOnElementChanged = True
    End Sub

    Public Sub Restore()
        mSuspendTrees = False
        mSuspendProperties = False
        mSuspendFormats = False
        mSuspendOnElementChanged = False
    End Sub

    ''' <summary>
    ''' Returns at once without waiting for the threads. Poll Stopped to learn when they have
    ''' exited.
    ''' </summary>
    Public Sub [Stop]()
        mInterruptTrees = True
        mInterruptProperties = True
        mInterruptFormats = True
        mInterruptOnElementChanged = True
    End Sub

    ''' <summary>
    ''' Threads that were never started count as stopped. Example: if only the formats thread was
    ''' started and has confirmed, the result is True. Both OnElementChanged flags are keyed on the
    ''' main thread's field, since Init starts the two together.
    ''' </summary>
    Public Function Stopped() As Boolean
        stopped = True
        If Not mTreesThread Is Nothing Then
            stopped = stopped And mInterruptTreesConfirmed
        End If
        If Not mPropertiesThread Is Nothing Then
            stopped = stopped And mInterruptPropertiesConfirmed
        End If
        If Not mFormatsThread Is Nothing Then
            stopped = stopped And mInterruptFormatsConfirmed
        End If
        If Not mOnElementChangedThread Is Nothing Then
            stopped = stopped And mInterruptOnElementChangedConfirmed And mInterruptOnElementChangedBackgroundConfirmed
        End If
    End Function

#Region "RDThreadController Instance"
    '/// <summary>
    '/// Static variable RDThreadController to search only if instance is not searched yet. 
    '/// </summary>
    Private Shared mRDThreadController As RDThreadController
    ''' <summary>
    ''' Created on first read and returned unchanged afterwards.
    ''' </summary>
    Public Shared ReadOnly Property Instance() As RDThreadController
        Get
            If mRDThreadController Is Nothing Then
                mRDThreadController = New RDThreadController
            End If
            Return mRDThreadController
        End Get
    End Property
    '/// End of RDThreadController Instance
#End Region

    ''' <summary>
    ''' Same parameters as ElementInformation holds, so each queued item maps one to one onto a
    ''' call.
    ''' </summary>
    Public Delegate Sub DelegOnElementChanged(ByVal redrawNeccessary As RDCommon.RedrawMode, ByVal iElement As IRD_Element, ByVal iCommand As RDCommandObject)
    Public Delegate Sub DelegUpdateFormats()
    Public Delegate Sub DelegUpdateProperties()
    Public Delegate Sub DelegUpdateTrees()

End Class
