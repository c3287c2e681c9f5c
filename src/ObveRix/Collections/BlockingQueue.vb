' Wraps a non-generic queue so that consumers block until an item arrives, a timeout expires or
' the queue is closed. Every operation locks the base SyncRoot. Enqueue wakes one waiting
' consumer, and Close clears the items and wakes all of them. After Close, Dequeue returns Nothing
' instead of waiting until Open is called.
Option Explicit On
Option Strict On
Option Infer On

Imports System.Threading

Namespace ObveRix.Collections

	' Helper class to implement a thread safe blocking queue.
	Public Class BlockingQueue(Of T)
		Inherits Queue

#Region "Fields"

		''' <summary>
		''' Guarded by SyncRoot; while False, Dequeue neither waits nor removes items.
		''' </summary>
		Private _open As Boolean = True

#End Region

#Region "Ctor"

		Public Sub New(collection As ICollection)
			MyBase.New(collection)
		End Sub

		Public Sub New(capacity As Integer, growFactor As Single)
			MyBase.New(capacity, growFactor)
		End Sub

		Public Sub New(capacity As Integer)
			MyBase.New(capacity)
		End Sub

		Public Sub New()
			MyBase.New()
		End Sub

		Protected Overrides Sub Finalize()
			Me.Close()
		End Sub

#End Region

#Region "Methods"

		Public Overrides Sub Clear()
			SyncLock MyBase.SyncRoot
				MyBase.Clear()
			End SyncLock
		End Sub

		Public Sub Close()
			SyncLock MyBase.SyncRoot
				Me._open = False
				MyBase.Clear()
				Monitor.PulseAll(MyBase.SyncRoot)
			End SyncLock
		End Sub

		Public Overrides Function Dequeue() As Object
			Return Dequeue(-1)
		End Function

		Public Overloads Function Dequeue(timeout As TimeSpan) As Object
			' Clamps to the Integer range and turns negatives other than -1 into 0, so -5 ms
			' becomes an immediate check while -1 ms keeps the infinite wait.
			Dim milliseconds As Double = Math.Min(timeout.TotalMilliseconds, Integer.MaxValue)
			If milliseconds < 0 AndAlso milliseconds <> -1 Then milliseconds = 0
			Return Dequeue(CInt(milliseconds))
		End Function

		Public Overloads Function Dequeue(timeout As Integer) As Object
			SyncLock MyBase.SyncRoot
				Do While Me._open AndAlso MyBase.Count = 0
					' Wait releases the lock while sleeping; False means the timeout passed with
					' nothing queued, so Nothing is returned.
					If Not Monitor.Wait(MyBase.SyncRoot, timeout) Then
						Return Nothing
					End If
				Loop
				If Me._open Then
					Return MyBase.Dequeue()
				Else
					Return Nothing
				End If
			End SyncLock
		End Function

		Public Overrides Sub Enqueue(obj As Object)
			SyncLock MyBase.SyncRoot
				MyBase.Enqueue(obj)
				Monitor.Pulse(MyBase.SyncRoot)
			End SyncLock
		End Sub

		Public Sub Open()
			SyncLock MyBase.SyncRoot
				Me._open = True
			End SyncLock
		End Sub

#End Region

#Region "Properties"

		Public ReadOnly Property Closed() As Boolean
			Get
				Return Not Me._open
			End Get
		End Property

#End Region

	End Class

End Namespace
