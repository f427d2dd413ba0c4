/*
 * Wraps drawing status messages for WPF binding. DrawingMessagesViewModel makes one
 * DrawingMessageViewModel per message, in enumeration order. Each wrapper reads IsComplete and
 * DrawingMessage straight from its message on every get.
 */
using WeltaRia.BusinessLogic;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;

namespace WeltaRia.DECGraphic
{
	public class DrawingMessageViewModel : INotifyPropertyChanged
	{
		private DrawingStatusMessage _drawingStatus;

		public DrawingMessageViewModel(DrawingStatusMessage message)
		{
			_drawingStatus = message;
		}

		public bool IsComplete
		{
			get
			{
				return _drawingStatus.IsComplete;
			}
		}

		public string DrawingMessage
		{
			get
			{
				return _drawingStatus.DrawingMessage;
			}
		}

		public event PropertyChangedEventHandler PropertyChanged;

		protected virtual void OnPropertyChanged(string propertyName)
		{
			if (PropertyChanged != null)
			{
				PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
			}
		}
	}

	public class DrawingMessagesViewModel
	{
		private readonly ReadOnlyCollection<DrawingMessageViewModel> _drawingMessages;

		public DrawingMessagesViewModel(DrawingStatusMessageList messages)
		{
			List<DrawingMessageViewModel> viewModelList = new List<DrawingMessageViewModel>();
			foreach (DrawingStatusMessage msg in messages)
			{
				viewModelList.Add(new DrawingMessageViewModel(msg));
			}
			// The list is copied at construction, so messages added to the source afterwards do
			// not appear.
			_drawingMessages = new ReadOnlyCollection<DrawingMessageViewModel>(viewModelList);
		}

		public ReadOnlyCollection<DrawingMessageViewModel> DrawingMessages
		{
			get
			{
				return _drawingMessages;
			}
		}
	}
}
