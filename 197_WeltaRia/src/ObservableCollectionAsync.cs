/*
 * Extends ObservableCollection so that adds, clears and removes can be routed through an optional
 * WPF Dispatcher. With no dispatcher each change runs on the calling thread. Otherwise it runs
 * synchronously on the dispatcher's thread.
 */
using System;
using System.Collections.ObjectModel;
using System.Windows.Threading;

namespace WeltaRia
{
	public class ObservableCollectionAsync<T> : ObservableCollection<T>
    {
      /// <summary>
      /// Null means changes are applied directly. The setter can change the dispatcher at any time.
      /// </summary>
      private Dispatcher m_dispatcher;

      public ObservableCollectionAsync() : base()
      {}

      public ObservableCollectionAsync(Dispatcher dispatcher) : base()
      {
         m_dispatcher = dispatcher;
      }

      public Dispatcher UIDispatcher
      {
          get { return m_dispatcher;}

          set { m_dispatcher = value;}
      }

      public void AddItem(T item)
      {
			if(m_dispatcher == null)
			{
				this.Add(item);
				return;
			}

			// Dispatcher.Invoke blocks until the add has run on the dispatcher's thread.
			m_dispatcher.Invoke((Delegate)(Action)(() => this.Add(item)));
			
      }

      public void ClearCollection()
      {
			if(m_dispatcher == null)
			{
				this.Clear();
			   return;
			}

			m_dispatcher.Invoke((Delegate)(Action)(() => this.Clear()));
			
      }

      public bool RemoveItem(T item)
      {
          bool removed = false;

			if(m_dispatcher == null)
			{
				removed = this.Remove(item);
			   return removed;
			}

			m_dispatcher.Invoke((Delegate)(Action)(() => this.Remove(item)));
			// The removal result is judged by whether the item is still present. If a duplicate
			// remains, the method returns false even though one copy was removed.
			removed = !this.Items.Contains(item);
			return removed;
      }
    }
}
