Imports System.Threading
Imports digiCentralArchiveSync
Imports digiCentralArchiveSync.ObveRix.Collections

''' <summary>Popups that stack and reveal, the queue that orders their moves, and the cross-thread setter.</summary>
<TestFixture>
Public Class PopupTests

    <Test>
    Public Sub PopupsStackUpwardsCloseTheGapAndRevealAgain()
        Dim first As New PopupNotifier()
        first.Show()
        ' The test waits until the popup is listed among the open forms before it reads its
        ' position.
        Assert.That(WaitFor(Function() Application.OpenForms.OfType(Of PopupNotifier)().Contains(first)), [Is].True)
        Dim bottom = first.Top
        Dim second As New PopupNotifier()
        second.Show()
        ' A new popup takes the bottom place and the older one moves up by the new one's height
        ' plus 5 pixels. With a height of 100 and a bottom of 700, the older popup ends at 595.
        Assert.That(WaitFor(Function() first.Top = bottom - second.Height - 5), [Is].True, "the older popup moves up")
        Assert.That(second.Top, [Is].EqualTo(bottom))

        first.Hide()
        ' Reveal makes a hidden popup visible again.
        first.Reveal()
        Assert.That(first.Visible, [Is].True)

        second.Close()
        ' Closing the newer popup moves the older one back down to the bottom place.
        Assert.That(first.Top, [Is].EqualTo(bottom), "closing the newer popup closes the gap")
        first.Close()
        Assert.That(first.IsDisposed AndAlso second.IsDisposed, [Is].True)
    End Sub

    <Test>
    Public Sub TheBlockingQueueHandsOutInOrderAndCloseReleasesWaiters()
        Dim queue As New BlockingQueue(Of Object)()
        queue.Enqueue("a")
        queue.Enqueue("b")
        Assert.That({queue.Dequeue(), queue.Dequeue()}, [Is].EqualTo({"a", "b"}))
        ' Dequeue with a timeout returns Nothing when nothing arrives in time.
        Assert.That(queue.Dequeue(TimeSpan.FromMilliseconds(50)), [Is].Null, "a timeout gives Nothing")

        ' A non-Nothing start value shows whether Dequeue returned Nothing or never returned at
        ' all.
        Dim released As Object = "not yet"
        Dim waiter As New Thread(Sub() released = queue.Dequeue())
        waiter.Start()
        ' The pause gives the thread time to block in Dequeue before Close releases it.
        Thread.Sleep(100)
        queue.Close()
        Assert.That(waiter.Join(2000), [Is].True)
        Assert.That(released, [Is].Null)
    End Sub

    <Test>
    Public Sub ThePropertySetterMarshalsToTheOwnerAndIgnoresAValueOfAnotherType()
        Using form As New Form()
            form.Show()
            Dim setter As New ThreadSafePropertySetter(form)
            Dim worker As New Thread(Sub()
                                         setter.SetProperty(form, "Text", "from a worker")
                                         setter.SetProperty(form, "Opacity", 1)
                                     End Sub)
            worker.Start()
            Assert.That(WaitFor(Function() Not worker.IsAlive), [Is].True)
            Assert.That(form.Text, [Is].EqualTo("from a worker"))
            form.Opacity = 0.5
            setter.SetProperty(form, "Opacity", 1)
            ' The form starts at an opacity of 1, so setting 0.5 on the UI thread first is what
            ' makes the dropped Integer visible.
            Assert.That(form.Opacity, [Is].EqualTo(0.5).Within(0.01), "an Integer for a Double property is dropped")
        End Using
    End Sub

End Class
