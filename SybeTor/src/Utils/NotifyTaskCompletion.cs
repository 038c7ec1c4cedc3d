using System.ComponentModel;
using System.Threading.Tasks;

namespace SybeTor.Utils
{
    /// <summary>
    /// Raises IsSuccessfullyCompleted when the task ends with a result; a failed task raises
    /// nothing. The continuation runs on the creating thread's context.
    /// </summary>
    public class NotifyTaskCompletion<TResult> : INotifyPropertyChanged
    {
        public NotifyTaskCompletion(Task<TResult> task)
        {
            Task = task;
            WatchTaskAsync(task);
        }

        private async void WatchTaskAsync(Task task)
        {
            try
            {
                await task;
            }
            catch
            {
            }

            if (IsSuccessfullyCompleted)
            {
                PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(nameof(IsSuccessfullyCompleted)));
            }
        }

        public Task<TResult> Task { get; }

        public TResult Result => IsSuccessfullyCompleted ? Task.Result : default(TResult);

        public bool IsSuccessfullyCompleted => Task.Status == TaskStatus.RanToCompletion;

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
