/*
 * Checks that a worker's failures leave the threading bookkeeping usable. A Run that throws still
 * ends Stopped and drops out of the controller's running count. A status listener that throws does
 * not stop the sinks from changing their listeners on another thread.
 */
using System;
using System.Threading.Tasks;
using System.Windows.Forms;
using Brivelin.PrilaZo.Threading;
using Xunit;

public class ThreadingTests
{
    /// <summary>
    /// Its Run returns 0 or throws, depending on Fail; Tick raises a progress status tick as a
    /// running thread would.
    /// </summary>
    class Worker : ThreadBase
    {
        public bool Fail;
        public override int Run()
        {
            if (Fail) throw new InvalidOperationException("run failed");
            return 0;
        }
        public void Tick() { FireStatusTick(ThreadBaseState.Progress); }
    }

    [Fact]
    public void AWorkerWhoseRunFailsNoLongerCountsAsRunning()
    {
        Worker worker = new Worker { Fail = true };
        ThreadController controller = new ThreadController();
        controller.AddThreadSink(new ThreadSink(worker));

        // RunOuter passes the exception from Run on to the caller.
        Assert.Throws<InvalidOperationException>(() => worker.RunOuter());
        Assert.Equal(ThreadBaseState.Stopped, worker.BaseData.LastStatus.State);
        Assert.False(controller.AnyRunningThreads);
    }

    [Fact]
    public void AListenerThatThrowsLeavesTheSinksFreeForOtherThreads()
    {
        StatusTickHandler failing = delegate(StatusTickEventArgs e) { throw new InvalidOperationException("listener failed"); };
        using (Control form = new Control())
        {
            Worker worker = new Worker();
            ThreadSink sink = new ThreadSink(worker);
            ThreadSinkEx sinkEx = new ThreadSinkEx(worker);
            sink.SetListener(form, failing);
            sinkEx.AddListener(form, failing);
            // The tick reaches both failing listeners before their registrations are changed.
            worker.Tick();

            // The UI thread changes the listeners while the worker goes on.
            Assert.True(Task.Run(() => sink.ClearListener()).Wait(5000));
            Assert.True(Task.Run(() => sinkEx.RemoveListener(form, failing)).Wait(5000));
        }
    }
}
