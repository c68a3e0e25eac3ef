using System;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;

namespace C1.Phone.FlexGrid
{
	/// <summary>
	/// Represents the font, colours and alignment applied to the cells of a row or column
	/// (see <see cref="RowCol.CellStyle"/> and <see cref="RowCol.HeaderCellStyle"/>).
	/// A null property means "not set": the cell keeps what the grid gave it.
	/// </summary>
	public class CellStyle : INotifyPropertyChanged
	{
		#region ** fields
		FontFamily _fontFamily;
		FontWeight? _fontWeight;
		FontStyle? _fontStyle;
		double? _fontSize;
		bool? _textWrapping;
		TextTrimming? _textTrimming;
		Brush _background;
		Brush _foreground;
		HorizontalAlignment? _hAlign;
		VerticalAlignment? _vAlign;
		#endregion

		#region ** object model
		/// <summary>
		/// Gets or sets the font family of the cell text.
		/// </summary>
		public FontFamily FontFamily
		{
			get { return _fontFamily; }
			set { if (value != _fontFamily) { _fontFamily = value; OnPropertyChanged("FontFamily"); } }
		}
		/// <summary>
		/// Gets or sets the font weight of the cell text.
		/// </summary>
		public FontWeight? FontWeight
		{
			get { return _fontWeight; }
			set { if (!Equals(value, _fontWeight)) { _fontWeight = value; OnPropertyChanged("FontWeight"); } }
		}
		/// <summary>
		/// Gets or sets the font style of the cell text.
		/// </summary>
		public FontStyle? FontStyle
		{
			get { return _fontStyle; }
			set { if (!Equals(value, _fontStyle)) { _fontStyle = value; OnPropertyChanged("FontStyle"); } }
		}
		/// <summary>
		/// Gets or sets the font size of the cell text.
		/// </summary>
		public double? FontSize
		{
			get { return _fontSize; }
			set { if (value != _fontSize) { _fontSize = value; OnPropertyChanged("FontSize"); } }
		}
		/// <summary>
		/// Gets or sets whether the cell text wraps.
		/// </summary>
		public bool? TextWrapping
		{
			get { return _textWrapping; }
			set { if (value != _textWrapping) { _textWrapping = value; OnPropertyChanged("TextWrapping"); } }
		}
		/// <summary>
		/// Gets or sets how the cell text is trimmed when it does not fit.
		/// </summary>
		public TextTrimming? TextTrimming
		{
			get { return _textTrimming; }
			set { if (value != _textTrimming) { _textTrimming = value; OnPropertyChanged("TextTrimming"); } }
		}
		/// <summary>
		/// Gets or sets the cell background (selected cells keep the selection background).
		/// </summary>
		public Brush Background
		{
			get { return _background; }
			set { if (value != _background) { _background = value; OnPropertyChanged("Background"); } }
		}
		/// <summary>
		/// Gets or sets the colour of the cell text (selected cells keep the selection colour).
		/// </summary>
		public Brush Foreground
		{
			get { return _foreground; }
			set { if (value != _foreground) { _foreground = value; OnPropertyChanged("Foreground"); } }
		}
		/// <summary>
		/// Gets or sets the horizontal alignment of the cell content.
		/// </summary>
		public HorizontalAlignment? HorizontalAlignment
		{
			get { return _hAlign; }
			set { if (value != _hAlign) { _hAlign = value; OnPropertyChanged("HorizontalAlignment"); } }
		}
		/// <summary>
		/// Gets or sets the vertical alignment of the cell content.
		/// </summary>
		public VerticalAlignment? VerticalAlignment
		{
			get { return _vAlign; }
			set { if (value != _vAlign) { _vAlign = value; OnPropertyChanged("VerticalAlignment"); } }
		}
		/// <summary>
		/// Occurs when a property of the style changes.
		/// </summary>
		public event PropertyChangedEventHandler PropertyChanged;

		/// <summary>
		/// Applies the properties that are set to a cell: the background to the cell border, the
		/// alignment to its content, and the font and colour to the text blocks and controls in it.
		/// </summary>
		/// <param name="bdr">Border that represents the cell.</param>
		/// <param name="state">Selected state of the cell: selected cells keep the selection colours.</param>
		public void Apply(Border bdr, SelectedState state)
		{
			bool plain = state == SelectedState.None;
			if (_background != null && plain)
			{
				bdr.Background = _background;
			}
			var content = bdr.Child as FrameworkElement;
			if (content != null)
			{
				if (_hAlign != null) content.HorizontalAlignment = _hAlign.Value;
				if (_vAlign != null) content.VerticalAlignment = _vAlign.Value;
			}
			foreach (var e in C1.Util.Util.GetChildrenOfType<FrameworkElement>(bdr))
			{
				var tb = e as TextBlock;
				if (tb != null)
				{
					if (_fontFamily != null) tb.FontFamily = _fontFamily;
					if (_fontWeight != null) tb.FontWeight = _fontWeight.Value;
					if (_fontStyle != null) tb.FontStyle = _fontStyle.Value;
					if (_fontSize != null) tb.FontSize = _fontSize.Value;
					if (_foreground != null && plain) tb.Foreground = _foreground;
					if (_textWrapping != null) tb.TextWrapping = _textWrapping.Value ? System.Windows.TextWrapping.Wrap : System.Windows.TextWrapping.NoWrap;
					if (_textTrimming != null) tb.TextTrimming = _textTrimming.Value;
					if (_hAlign == System.Windows.HorizontalAlignment.Right) tb.TextAlignment = TextAlignment.Right;
					if (_hAlign == System.Windows.HorizontalAlignment.Center) tb.TextAlignment = TextAlignment.Center;
					if (_hAlign == System.Windows.HorizontalAlignment.Left) tb.TextAlignment = TextAlignment.Left;
				}
				var ctl = e as Control;
				if (ctl != null)
				{
					if (_fontFamily != null) ctl.FontFamily = _fontFamily;
					if (_fontWeight != null) ctl.FontWeight = _fontWeight.Value;
					if (_fontStyle != null) ctl.FontStyle = _fontStyle.Value;
					if (_fontSize != null) ctl.FontSize = _fontSize.Value;
					if (_foreground != null && plain) ctl.Foreground = _foreground;
				}
			}
		}
		#endregion

		#region ** implementation
		void OnPropertyChanged(string name)
		{
			if (PropertyChanged != null)
			{
				PropertyChanged(this, new PropertyChangedEventArgs(name));
			}
		}
		#endregion
	}
}
