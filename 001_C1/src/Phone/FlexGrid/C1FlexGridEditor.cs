using System;
using Microsoft.Phone.Controls;
using System.Windows.Controls.Primitives;
using System.Collections;
using System.ComponentModel;
using System.Windows.Media;
using System.Windows.Input;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using Microsoft.Phone.Shell;

namespace C1.Phone.FlexGrid
{
	/// <summary>
	/// An editor for the C1FlexGrid control that shows a list of predefined values in a popup.
	/// </summary>
	[TemplatePart(Name = TextBoxPartName, Type = typeof(TextBox))]
	[TemplatePart(Name = RootPartName, Type = typeof(Grid))]
	[TemplatePart(Name = PopupPartName, Type = typeof(Popup))]
	[TemplatePart(Name = ListBoxPartName, Type = typeof(ListBox))]
	public class C1FlexGridEditor : Control
	{
		// ** fields

		const string PopupPartName = "_popup";
		const string TextBoxPartName = "_textBox";
		const string ListBoxPartName = "_listBox";
		const string RootPartName = "_root";

		/// <summary>
		/// The frame and page are held only while the popup is open. ClosePopup clears them.
		/// </summary>
		PhoneApplicationFrame _frame;
		PhoneApplicationPage _page;
		Popup _popup;
		ListBox _listBox;
		TextBox _textBox;
		Grid _root;

		C1FlexGrid _flexGrid;
		/// <summary>
		/// UI state saved by OpenPopup and restored by ClosePopup.
		/// </summary>
		bool _flexGridHitTestVisible;
		bool _savedSystemTrayIsVisible;
		bool _savedApplicationBarIsVisible;

		bool _isLoaded;
		/// <summary>
		/// Set when OpenPopup runs before the template is applied. OnApplyTemplate replays the
		/// open.
		/// </summary>
		bool _openPopup;

		// ** dependency properties

		/// <summary>
		/// Identifies the <see cref="Text"/> dependency property.
		/// </summary>
		public static readonly DependencyProperty TextProperty =
			DependencyProperty.Register("Text", typeof(string), typeof(C1FlexGridEditor), null);

		/// <summary>
		/// Identifies the <see cref="ItemsSource"/> dependency property.
		/// </summary>
		public static readonly DependencyProperty ItemsSourceProperty =
			DependencyProperty.Register("ItemsSource", typeof(IEnumerable), typeof(C1FlexGridEditor), null);

		/// <summary>
		/// Identifies the <see cref="IsEditable"/> dependency property.
		/// </summary>
		public static readonly DependencyProperty IsEditableProperty =
			DependencyProperty.Register("IsEditable", typeof(bool), typeof(C1FlexGridEditor), null);

		// ** properties

		/// <summary>
		/// Gets or sets the text associated with this editor.
		/// </summary>
		public string Text
		{
			get { return (string)GetValue(TextProperty); }
			set { SetValue(TextProperty, value); }
		}
		/// <summary>
		/// Gets or sets the collection of predefined items to display when the editor is open.
		/// </summary>
		public IEnumerable ItemsSource
		{
			get { return (IEnumerable)GetValue(ItemsSourceProperty); }
			set { SetValue(ItemsSourceProperty, value); }
		}
		/// <summary>
		/// Gets or sets a value that determines whether the user can type values into the editor.
		/// </summary>
		public bool IsEditable
		{
			get { return (bool)GetValue(IsEditableProperty); }
			set { SetValue(IsEditableProperty, value); }
		}

		// ** ctor

		/// <summary>
		/// Creates an instance of a C1FlexGridEditor.
		/// </summary>
		/// <param name="flexGrid"><see cref="C1FlexGrid"/> associated with this editor.</param>
		public C1FlexGridEditor(C1FlexGrid flexGrid)
		{
			DefaultStyleKey = typeof(C1FlexGridEditor);
			_flexGrid = flexGrid;
		}

		// ** object model

		/// <summary>
		/// Sets up the editor when its template is applied.
		/// </summary>
		public override void OnApplyTemplate()
		{
			base.OnApplyTemplate();

			// get parts
			_popup = this.GetTemplateChild(PopupPartName) as Popup;
			_root = this.GetTemplateChild(RootPartName) as Grid;
			_listBox = this.GetTemplateChild(ListBoxPartName) as ListBox;
			_textBox = this.GetTemplateChild(TextBoxPartName) as TextBox;

			// re-attach popup contents to a new popup (to work-around Silverlight bug)
			if (_popup != null)
			{
				// The template's popup is emptied. Its content moves to a new Popup that is not
				// part of the template tree.
				var content = _popup.Child;
				_popup.Child = null;
				_popup = new Popup();
				_popup.Child = content;
			}

			// wire parts to child elements
			_textBox.SetBinding(TextBox.TextProperty, new Binding("Text") { Source = this, Mode = BindingMode.TwoWay });
			_textBox.SetBinding(TextBox.IsEnabledProperty, new Binding("IsEditable") { Source = this });
			_listBox.SetBinding(ListBox.ItemsSourceProperty, new Binding("ItemsSource") { Source = this });

			// open popup?
			_isLoaded = true;
			if (_openPopup)
			{
				OpenPopup();
			}
		}

		#region Popup

		/// <summary>
		/// Opens the popup window.
		/// </summary>
		public void OpenPopup()
		{
			// Recorded on every call, including the replay after the template loads.
			_flexGridHitTestVisible = _flexGrid.IsHitTestVisible;

			// wait for the template to be applied
			if (!_isLoaded)
			{
				_openPopup = true;
				return;
			}

			if (!DesignerProperties.IsInDesignTool)
			{
				// Saves the tray visibility so ClosePopup can restore it. SystemTray access can
				// throw InvalidOperationException off the UI thread.
				Action hideSysTray = delegate
				{
					try
					{
						_savedSystemTrayIsVisible = SystemTray.IsVisible;
						SystemTray.IsVisible = false;

					}
					catch (InvalidOperationException) // not UI thread
					{
					}
				};
				try
				{
					hideSysTray();
				}
				catch (InvalidOperationException) // not UI thread
				{
					Dispatcher.BeginInvoke(hideSysTray);
				}

				_frame = _frame ?? Application.Current.RootVisual as PhoneApplicationFrame;
				AdjustPopupChildForCurrentOrientation(_frame);

				// The frame's content is taken to be a PhoneApplicationPage.
				_page = _frame.Content as PhoneApplicationPage;
				_page.BackKeyPress += HandlePageBackKeyPress;

				_frame.OrientationChanged += HandleFrameOrientationChanged;
				_listBox.SelectionChanged += HandleListBoxSelectionChanged;
				_textBox.KeyDown += HandleTextBoxKeyDown;

				// The application bar state is saved only when the page has a bar.
				if (_page.ApplicationBar != null)
				{
					_savedApplicationBarIsVisible = _page.ApplicationBar.IsVisible;
					_page.ApplicationBar.IsVisible = false;
				}

				_popup.IsOpen = true;
				// Taps cannot reach the grid while the popup covers it.
				_flexGrid.IsHitTestVisible = false;

				// typing replaces the value
				_textBox.Focus();
				_textBox.SelectAll();
			}
		}
		/// <summary>
		/// Closes the popup window.
		/// </summary>
		/// <param name="cancel">Whether to cancel the changes.</param>
		public void ClosePopup(bool cancel)
		{
			// Before the template is applied, nothing was opened, so nothing is undone; nor after
			// the popup closed (the grid's FinishEditing calls back here).
			if (_isLoaded && _popup.IsOpen)
			{
				if (!DesignerProperties.IsInDesignTool)
				{
					_frame.OrientationChanged -= HandleFrameOrientationChanged;
					_listBox.SelectionChanged -= HandleListBoxSelectionChanged;
					_textBox.KeyDown -= HandleTextBoxKeyDown;

					Action showSysTray = delegate
					{
						try
						{
							SystemTray.IsVisible = _savedSystemTrayIsVisible;
						}
						catch (InvalidOperationException) // not UI thread
						{
						}
					};
					try
					{
						showSysTray();
					}
					catch (InvalidOperationException) // not UI thread
					{
						Dispatcher.BeginInvoke(showSysTray);
					}

					if (_page.ApplicationBar != null)
					{
						_page.ApplicationBar.IsVisible = _savedApplicationBarIsVisible;
					}
				}

				// The Back handler is detached outside the design-tool check.
				_page.BackKeyPress -= HandlePageBackKeyPress;
				_page = null;
				_frame = null;

				_popup.IsOpen = false;
				// The grid edit ends only after the popup closes. Back cancels; a list pick or
				// Enter commits.
				_flexGrid.FinishEditing(cancel);
				_flexGrid.IsHitTestVisible = _flexGridHitTestVisible;
				_flexGrid.Focus();
			}
		}
		private void HandleListBoxSelectionChanged(object sender, SelectionChangedEventArgs e)
		{
			// Text is set before closing, so FinishEditing reads the chosen value through the
			// binding. A non-string item yields null.
			_textBox.Text = _listBox.SelectedValue as string;
			ClosePopup(false);
		}

		private void HandleTextBoxKeyDown(object sender, KeyEventArgs e)
		{
			// close the popup on Enter key
			if (e.Key == Key.Enter)
			{
				ClosePopup(false);
			}
		}

		private void HandlePageBackKeyPress(object sender, CancelEventArgs e)
		{
			ClosePopup(true);
			// Canceling keeps the page from navigating back. Back only closes the popup.
			e.Cancel = true;
		}

		void HandleFrameOrientationChanged(object sender, OrientationChangedEventArgs e)
		{
			AdjustPopupChildForCurrentOrientation((PhoneApplicationFrame)sender);
		}

		/// <summary>
		/// Keeps the full-screen popup upright. LandscapeLeft rotates 90° and shifts right by the
		/// frame width; LandscapeRight rotates -90° and shifts down by the frame height. The sizes
		/// swap: with w=480 and h=800, landscape gives Width 800 and Height 480.
		/// </summary>
		void AdjustPopupChildForCurrentOrientation(PhoneApplicationFrame frame)
		{
			if (_popup != null)
			{
				FrameworkElement popupChildRoot = _popup.Child as FrameworkElement;
				if (popupChildRoot != null)
				{
					double w = frame.ActualWidth;
					double h = frame.ActualHeight;

					// PortraitUp and PortraitDown both carry the Portrait flag.
					var isPortrait = ((frame.Orientation & PageOrientation.Portrait) == PageOrientation.Portrait);

					// adjust popup content to current orientation
					// and center on screen
					var transforms = new TransformGroup();
					switch (frame.Orientation)
					{
						case PageOrientation.LandscapeLeft:
							transforms.Children.Add(new RotateTransform() { Angle = 90.0 });
							transforms.Children.Add(new TranslateTransform() { X = w });
							break;
						case PageOrientation.LandscapeRight:
							transforms.Children.Add(new RotateTransform() { Angle = -90.0 });
							transforms.Children.Add(new TranslateTransform() { Y = h });
							break;
					}
					popupChildRoot.RenderTransform = transforms;

					// constrain popup to actual size (so it doesn't cover the application bar)
					popupChildRoot.Width = isPortrait ? w : h;
					popupChildRoot.Height = isPortrait ? h : w;
				}
			}
		}

		#endregion
	}
}
