using System;
using System.Collections.Concurrent;
using System.Text;
using System.IO;
using System.Threading.Tasks;

namespace PlanPrep
{
	/// <summary>
	/// Messages are queued by callers and written in batches by one background loop, so a call to
	/// Log never waits on file I/O.
	/// </summary>
	public static class OptimizedLogger
	{
		private static string logFilePath = "C:/Users/JaneDoe/Desktop/log7.txt";
		private static ConcurrentQueue<string> logQueue = new ConcurrentQueue<string>();
		/// <summary>
		/// Set once the background loop has been started; nothing clears it, so the loop starts
		/// once per process.
		/// </summary>
		private static bool isLogging = false;

		static OptimizedLogger()
		{
			// Start the background task that processes the log queue
			isLogging = true;
			Task.Run(() => ProcessLogQueue());
		}

		/// <summary>
		/// Adds a message to the log queue without blocking the caller.
		/// </summary>
		public static void Log(string message)
		{
			logQueue.Enqueue($"{DateTime.Now}: {message}");
			EnsureLoggingStarted();
		}

		/// <summary>
		/// Adds an exception to the log queue without blocking the caller.
		/// </summary>
		public static void LogError(string message, Exception ex)
		{
			logQueue.Enqueue($"{DateTime.Now}: ERROR - {message}");
			// The full exception text goes in as a second entry, so it lands on its own lines
			// under the error message.
			logQueue.Enqueue(ex.ToString());
			EnsureLoggingStarted();
		}

		/// <summary>
		/// Ensures that the background logging task is running.
		/// </summary>
		private static void EnsureLoggingStarted()
		{
			if (!isLogging)
			{
				isLogging = true;
				Task.Run(() => ProcessLogQueue());
			}
		}

		/// <summary>
		/// Background task to process log entries every 100ms and write to file.
		/// </summary>
		private static async Task ProcessLogQueue()
		{
			while (true)
			{
				// Everything queued so far is drained into one buffer, so each 100 ms cycle makes
				// at most one file append.
				if (!logQueue.IsEmpty)
				{
					StringBuilder logBuilder = new StringBuilder();

					// Dequeue all logs
					while (logQueue.TryDequeue(out string logEntry))
					{
						logBuilder.AppendLine(logEntry);
					}

					// Try to write to the log file without affecting main execution
					try
					{
						// If the write fails, the drained entries are dropped rather than
						// requeued.
						File.AppendAllText(logFilePath, logBuilder.ToString());
					}
					catch (Exception ex)
					{
						// Log failure silently without crashing
						Console.WriteLine("Failed to write logs: " + ex.Message);
					}
				}

				// Delay slightly to avoid tight looping
				await Task.Delay(100);
			}
		}
	}
}
