/*
 * JobClass runs its Work delegate on a thread-pool thread, passing itself as the argument; Work
 * must be set before StartWork, which Threading.go calls.
 */
using System;
using System.Threading;
using System.Net.Sockets;

namespace Chat.ChatNew
{
	#region Threading

	public class Threading {
    public void go(JobClass job) {
    job.StartWork();
		}
	}

	#endregion

	#region JobClass

	public class JobClass {

		public WorkFun Work;

		/// <summary>
		/// Plugin to ThreadPool mechanism
		/// </summary>
		public void StartWork() {
			ThreadPool.QueueUserWorkItem(new WaitCallback(Start));
		}

		private void Start(Object state) {
			Work(this);
		}
    public delegate void WorkFun(Object e);
	}
	#endregion
}
