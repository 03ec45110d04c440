/*
 * Keeps a grid of tile cells for a maze editor, paints them into a scrollable WinForms control,
 * and saves and loads them in a small binary format. A Grid hooks the control's Paint event and
 * redraws the visible cells. A zero-size child panel placed just past the grid's lower-right
 * corner gives the control its scroll extent. Resize reallocates the cell array, can copy old
 * cells and fill new ones with a default, and raises events before and after. Open checks a header
 * of type bytes, version, width and height, maps each failure to a GridFileException subtype, then
 * reads one ID byte per cell.
 */
using System;
using System.IO;
using System.Text;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using TalneTec.Utilities;

namespace MazeMaker
{
	#region Classes for storing/restoring the edit area to/from file

	#region Exceptions

	/// <summary>
	/// Base for all grid-file errors, carrying the file name given by the caller; constructors
	/// without a uri leave Uri null.
	/// </summary>
	class GridFileException : FormatException
	{
		public const string defaultGridFileExceptionMessage = "The file is not a valid Maze Maker Grid file.";

		protected readonly string uri;
		public string Uri { get { return uri; } }

		public GridFileException() : base(defaultGridFileExceptionMessage) { }

		public GridFileException(string uri) : base(defaultGridFileExceptionMessage)
		{ this.uri = uri; }

		public GridFileException(string uri, string message) : base(message)
		{ this.uri = uri; }

		public GridFileException(Exception innerException) : base(defaultGridFileExceptionMessage, innerException) { }

		public GridFileException(string uri, Exception innerException) : base(defaultGridFileExceptionMessage, innerException)
		{ this.uri = uri; }

		public GridFileException(string uri, string message, Exception innerException) : base(message, innerException)
		{ this.uri = uri; }
	}

	/// <summary>
	/// Thrown by Open when the leading bytes differ from fileTypeID.
	/// </summary>
	class TypeIDException : GridFileException
	{
		public const string defaultTypeIDExceptionMessage = "The file is not a valid Maze Maker Grid file. (Unknown Type ID)";

		public TypeIDException() : base(null, defaultTypeIDExceptionMessage) { }

		public TypeIDException(string uri) : base(uri, defaultTypeIDExceptionMessage) { }

		public TypeIDException(string uri, string message) : base(uri, message) { }

		public TypeIDException(Exception innerException) : base(null, defaultTypeIDExceptionMessage, innerException) { }

		public TypeIDException(string uri, Exception innerException) : base(uri, defaultTypeIDExceptionMessage, innerException) { }

		public TypeIDException(string uri, string message, Exception innerException) : base(uri, message, innerException) { }
	}

	/// <summary>
	/// Thrown by Open when the stored version is greater than fileTypeVersion.
	/// </summary>
	class FutureVersionException : GridFileException
	{
		public const string defaultFutureVersionExceptionMessage = "The file was created by newer version of Map Maker.";

		public FutureVersionException() : base(null, defaultFutureVersionExceptionMessage) { }

		public FutureVersionException(string uri) : base(uri, defaultFutureVersionExceptionMessage) { }

		public FutureVersionException(string uri, string message) : base(uri, message) { }

		public FutureVersionException(Exception innerException) : base(null, defaultFutureVersionExceptionMessage, innerException) { }

		public FutureVersionException(string uri, Exception innerException) : base(uri, defaultFutureVersionExceptionMessage, innerException) { }

		public FutureVersionException(string uri, string message, Exception innerException) : base(uri, message, innerException) { }
	}

	/// <summary>
	/// Thrown by Open for any stored version lower than fileTypeVersion, since greater ones are
	/// caught first.
	/// </summary>
	class UnknownVersionException : GridFileException
	{
		public const string defaultUnknownVersionExceptionMessage = "The file is not a valid Maze Maker Grid file. (Unknown Version)";

		public UnknownVersionException() : base(null, defaultUnknownVersionExceptionMessage) { }

		public UnknownVersionException(string uri) : base(uri, defaultUnknownVersionExceptionMessage) { }

		public UnknownVersionException(string uri, string message) : base(uri, message) { }

		public UnknownVersionException(Exception innerException) : base(null, defaultUnknownVersionExceptionMessage, innerException) { }

		public UnknownVersionException(string uri, Exception innerException) : base(uri, defaultUnknownVersionExceptionMessage, innerException) { }

		public UnknownVersionException(string uri, string message, Exception innerException) : base(uri, message, innerException) { }
	}

	/// <summary>
	/// Thrown by Open when width or height is zero or negative, or when the Resize to those sizes
	/// did not take effect.
	/// </summary>
	class UnsupportedDimentionsException : GridFileException
	{
		public const string defaultUnsupportedDimentionsExceptionMessage =
			"The file is not a valid Maze Maker Grid file. (Unsupported Dimentions)";

		public UnsupportedDimentionsException() : base(null, defaultUnsupportedDimentionsExceptionMessage) { }

		public UnsupportedDimentionsException(string uri) : base(uri, defaultUnsupportedDimentionsExceptionMessage) { }

		public UnsupportedDimentionsException(string uri, string message) : base(uri, message) { }

		public UnsupportedDimentionsException(Exception innerException) : base(null, defaultUnsupportedDimentionsExceptionMessage, innerException) { }

		public UnsupportedDimentionsException(string uri, Exception innerException) : base(uri, defaultUnsupportedDimentionsExceptionMessage, innerException) { }

		public UnsupportedDimentionsException(string uri, string message, Exception innerException) : base(uri, message, innerException) { }
	}

	/// <summary>
	/// Open's outer catch turns any EndOfStreamException from the header reads into this.
	/// </summary>
	class EOFInHeaderException : GridFileException
	{
		public const string defaultEOFInHeaderExceptionMessage =
			"The file is not a valid Maze Maker Grid file. (Reached End Of File Early)";

		public EOFInHeaderException() : base(null, defaultEOFInHeaderExceptionMessage) { }

		public EOFInHeaderException(string uri) : base(uri, defaultEOFInHeaderExceptionMessage) { }

		public EOFInHeaderException(string uri, string message) : base(uri, message) { }

		public EOFInHeaderException(Exception innerException) : base(null, defaultEOFInHeaderExceptionMessage, innerException) { }

		public EOFInHeaderException(string uri, Exception innerException) : base(uri, defaultEOFInHeaderExceptionMessage, innerException) { }

		public EOFInHeaderException(string uri, string message, Exception innerException) : base(uri, message, innerException) { }
	}

	/// <summary>
	/// Raised for a short read among cell IDs; being a FormatException, not an
	/// EndOfStreamException, it passes through Open's outer catch unchanged.
	/// </summary>
	class EOFInMapDataException : GridFileException
	{
		public const string defaultEOFInMapDataExceptionMessage = "The file is incomplete.";

		public EOFInMapDataException() : base(null, defaultEOFInMapDataExceptionMessage) { }

		public EOFInMapDataException(string uri) : base(uri, defaultEOFInMapDataExceptionMessage) { }

		public EOFInMapDataException(string uri, string message) : base(uri, message) { }

		public EOFInMapDataException(Exception innerException) : base(null, defaultEOFInMapDataExceptionMessage, innerException) { }

		public EOFInMapDataException(string uri, Exception innerException) : base(uri, defaultEOFInMapDataExceptionMessage, innerException) { }

		public EOFInMapDataException(string uri, string message, Exception innerException) : base(uri, message, innerException) { }
	}
	#endregion Exceptions
	#endregion Classes for storing/restoring the edit area to/from file

	/// <summary>Grid of visable and usneeful tiles you place on top of each other to make a Maze.</summary>
	public class Grid
	{
		#region Constants
		/// <summary>
		/// Pixel size of one cell, used for drawing, for placing endMarker and for pixel-to-cell
		/// conversion.
		/// </summary>
		public const int cellWidth = 16, cellHeight = 16;
		public const int defaultBorderWidth = 2;
		/// <summary>
		/// Save writes these as a header and Open requires them to match exactly.
		/// </summary>
		public const string fileTypeID = "MMGF";
		public const UInt16 fileTypeVersion = 0x0100;
		#endregion Constants

		#region Members
		/// <summary>
		/// Indexed [x, y], so dimension 0 is Width and dimension 1 is Height; null entries are
		/// allowed and are skipped when drawing.
		/// </summary>
		CellType[,] cells;
		readonly CellType defaultCellType;

		readonly ScrollableControl panel;
		/// <summary>
		/// Zero-size child control; with AutoScroll on, its location sets how far the panel can
		/// scroll.
		/// </summary>
		Panel endMarker;

		/// <summary>
		/// When false, the indexer setter and Resize skip their drawing, leaving repaint to the
		/// caller.
		/// </summary>
		public bool autoDrawOnResize = true, autoDrawOnSetCell = true;
		
		#region Events
		public delegate void ResizeEventHandler(object sender, Size newSize);
		/// <summary>
		/// preResize is raised with the requested size before allocation, even if allocation then
		/// fails; postResize only after the new array is in place.
		/// </summary>
		event ResizeEventHandler preResizeHandlers, postResizeHandlers;
		public event ResizeEventHandler preResize
		{
			add { preResizeHandlers += value; }
			remove { preResizeHandlers -= value; }
		}
		public event ResizeEventHandler postResize
		{
			add { postResizeHandlers += value; }
			remove { postResizeHandlers -= value; }
		}

		/// <summary>
		/// Raised by the indexer setter with new EventArgs, and by Open once per cell read with
		/// null arguments.
		/// </summary>
		event EventHandler cellSetHandlers;
		public event EventHandler onCellSet
		{
			add { cellSetHandlers += value; }
			remove { cellSetHandlers -= value; }
		}

		public delegate void ExceptionEventHandler(object sender, Exception e);
		/// <summary>
		/// With subscribers, an OutOfMemoryException in Resize is passed to them and Resize returns
		/// with the old cells kept; with none, it is rethrown.
		/// </summary>
		event ExceptionEventHandler resizeOutOfMemoryHandlers;
		public event ExceptionEventHandler onResizeOutOfMemory
		{
			add { resizeOutOfMemoryHandlers += value; }
			remove { resizeOutOfMemoryHandlers -= value; }
		}
		#endregion Events

		Pen borderPen;
		int _borderWidth;
		/// <summary>
		/// Setting this also builds a new pen of that width, so drawing always uses a pen matching
		/// the current border.
		/// </summary>
		int borderWidth
		{
			get { return _borderWidth; }
			set
			{
				_borderWidth = value;
				borderPen = new Pen(SystemColors.WindowFrame, value);
			}
		}
		#endregion Members

		#region Properties
		/// <summary>
		/// No bounds check is made, so an out-of-range index throws from the array; the setter
		/// redraws only the one cell, not the whole grid.
		/// </summary>
		[IndexerName("Cells")]
		public CellType this[int x, int y]
		{
			get { return cells[x, y]; }
			set
			{
				cells[x, y] = value;
				if (autoDrawOnSetCell) Draw(x, y);
				if (cellSetHandlers != null) cellSetHandlers(this, new EventArgs());
			}
		}
		[IndexerName("Cells")]
		public CellType this[Point p]
		{
			get { return this[p.X, p.Y]; }
			set { this[p.X, p.Y] = value; }
		}

		/// <summary>
		/// Values below 1 become 1, so Width = 0 gives a one-column grid with Height unchanged.
		/// </summary>
		public int Width
		{
			get { return cells.GetLength(0); }
			set
			{
				if (value < 1) value = 1;
				Resize(value, Height);
			}
		}
		public int Height
		{
			get { return cells.GetLength(1); }
			set
			{
				if (value < 1) value = 1;
				Resize(Width, value);
			}
		}

		/// <summary>
		/// Unlike Width and Height, this setter passes its values to Resize without clamping.
		/// </summary>
		public Size Size
		{
			get { return new Size(Width, Height); }
			set { Resize(value.Width, value.Height); }
		}
		#endregion Properties

		public Grid(ScrollableControl panel) : this(panel, null) { }
		/// <summary>
		/// The grid starts as 0 by 0, so Width and Height are zero until Resize or Open. A null
		/// defaultCellType makes filled cells null.
		/// </summary>
		public Grid(ScrollableControl panel, CellType defaultCellType)
		{
			this.defaultCellType = defaultCellType;

			this.panel = panel;
			this.panel.AutoScroll = true;
			this.panel.Paint += panel_Paint;

			borderWidth = defaultBorderWidth;

			InitEndMarker();

			cells = new CellType[0, 0];
		}

		/// <summary>
		/// Starts at twice the border width, the same spot Resize gives a 0 by 0 grid.
		/// </summary>
		void InitEndMarker()
		{
			endMarker = new Panel();
			endMarker.Width = 0;
			endMarker.Height = 0;
			endMarker.Location = new Point(borderWidth * 2, borderWidth * 2);
			panel.Controls.Add(endMarker);
		}

		public bool IsInBounds(Point p) { return IsInBounds(p.X, p.Y); }
		/// <summary>
		/// True only when 0 &lt;= x &lt; Width and 0 &lt;= y &lt; Height; always false while the
		/// grid is 0 by 0.
		/// </summary>
		public bool IsInBounds(int x, int y)
		{
			if (x < Width && y < Height && x >= 0 && y >= 0) return true;
			else return false;
		}

		public void Resize(int newWidth, int newHeight)
		{ Resize(newWidth, newHeight, true, true); }
		public void Resize(int newWidth, int newHeight, bool preserve)
		{ Resize(newWidth, newHeight, preserve, true); }
		/// <summary>
		/// Growing 3x2 to 5x4 with both flags: the old block (to 3, 2) is copied, columns from 3 to
		/// 5 are filled for every row, then columns up to 3 are filled from row 2 to 4, covering
		/// all new cells once. When shrinking, only the overlap is copied. With fillWithDefault
		/// false, cells the copy does not reach stay null.
		/// </summary>
		public void Resize(int newWidth, int newHeight, bool preserve, bool fillWithDefault)
		{
			if (preResizeHandlers != null) preResizeHandlers(this, new Size(newWidth, newHeight));

			CellType[,] newCells;

			try
			{
				newCells = new CellType[newWidth, newHeight];

				if (preserve)
				{
					Functional.SetEach(newCells, new int[] { 0, 0 }, new int[] { Math.Min(newWidth, Width), Math.Min(newHeight, Height) }, GetValueAtBuiltIn.Copy, cells);
					if (fillWithDefault)
					{
						if (newWidth > Width)
							Functional.SetEach(newCells, new int[] { Width, 0 }, new int[] { newWidth, newHeight }, GetValueAtBuiltIn.Fill, defaultCellType);
						if (newHeight > Height)
							Functional.SetEach(newCells, new int[] { 0, Height }, new int[] { Math.Min(newWidth, Width), newHeight }, GetValueAtBuiltIn.Fill, defaultCellType);
					}
				}
				else if (fillWithDefault) Functional.SetEach(newCells, GetValueAtBuiltIn.Fill, defaultCellType);
			}
			catch (OutOfMemoryException e) { if (resizeOutOfMemoryHandlers != null) { resizeOutOfMemoryHandlers(this, e); return; } else throw; }

			cells = newCells;

			// Adding AutoScrollPosition, which is zero or negative, turns the grid's logical
			// extent into the control's scrolled coordinates. This keeps the scroll range right
			// while scrolled.
			endMarker.Location = new Point(newWidth * cellWidth + borderWidth * 2 + panel.AutoScrollPosition.X, newHeight * cellWidth + borderWidth * 2 + panel.AutoScrollPosition.Y);

			// Refresh makes the panel repaint, which reaches Draw through panel_Paint.
			if (autoDrawOnResize) Refresh();

			if (postResizeHandlers != null) postResizeHandlers(this, new Size(newWidth, newHeight));
		}

		public void Refresh() { panel.Refresh(); }

		void panel_Paint(object sender, PaintEventArgs e) { Draw(); }

		void Draw()
		{
			// This draws on a fresh Graphics from CreateGraphics rather than on the Paint event's
			// Graphics, and disposes it at the end.
			Graphics g = panel.CreateGraphics();

			// The pen is centred on the outline, so starting at half the border width keeps the
			// whole stroke inside the panel; the far corner is taken from endMarker with the
			// scroll offset removed.
			g.DrawRectangle(borderPen,
				borderWidth / 2 + panel.AutoScrollPosition.X, borderWidth / 2 + panel.AutoScrollPosition.Y,
				endMarker.Location.X - borderWidth - panel.AutoScrollPosition.X, endMarker.Location.Y - borderWidth - panel.AutoScrollPosition.Y);

			// Turns the panel's pixel corners into cell indices, widens each side by one to catch
			// partly visible cells, and clamps to the array. Scrolled 40 px right with border 2:
			// floor((0 - 2 + 40) / 16) = 2, so l starts at 1.
			int l = GetCellCoordX(0) - 1,
				t = GetCellCoordY(0) - 1,
				r = GetCellCoordX(panel.Size.Width - borderWidth) + 1,
				b = GetCellCoordY(panel.Size.Height - borderWidth) + 1;
			if (l < 0) l = 0;
			if (t < 0) t = 0;
			if (r > Width) r = Width;
			if (b > Height) b = Height;

			for (int y = t; y < b; y++)
				for (int x = l; x < r; x++)
					if (cells[x, y] != null) {g.DrawImage(cells[x, y].bitmap,
						borderWidth + x * cellWidth + panel.AutoScrollPosition.X, borderWidth + y * cellHeight + panel.AutoScrollPosition.Y);}
			g.Dispose();
		}
		/// <summary>
		/// Draws one cell at its scrolled position without a bounds check, and draws nothing when
		/// the cell is null.
		/// </summary>
		void Draw(int x, int y)
		{
			Graphics g = panel.CreateGraphics();

			if (cells[x, y] != null) g.DrawImage(cells[x,y].bitmap,
				borderWidth + x * cellWidth + panel.AutoScrollPosition.X, borderWidth + y * cellHeight + panel.AutoScrollPosition.Y);
			g.Dispose();
		}

		/// <summary>
		/// FileMode.Create replaces any existing file. The layout is the type ID as one byte per
		/// character, a 2-byte version, 4-byte width and height (14 header bytes), then one byte
		/// per cell.
		/// </summary>
		public void Save(string filename)
		{
			using (BinaryWriter file = new BinaryWriter(new FileStream(filename, FileMode.Create), new UnicodeEncoding(false, false)))
			{
				// Each char is cast to a byte and written as such, so the writer's Unicode
				// encoding does not apply to the type ID.
				foreach (char c in fileTypeID) file.Write((byte)c);
				file.Write(fileTypeVersion);
				file.Write((Int32)Width);	file.Write((Int32)Height);
				// Each cell is written as its ID. A null cell, which can occur after Resize with
				// fillWithDefault false or a null default, is written as ID zero, which Open reads back as null.
				Functional.DoEach(cells, delegate(int[] i, System.Array a, ref object r, object[] e) {file.Write(a.GetValue(i) == null ? (byte)0 : ((CellType)a.GetValue(i)).ID);});
			}
		}
		/// <summary>Opens the specified file as the the last saved version of this grid.</summary>
		public void Open(string filename)
		{
			// The outer try covers the whole read but catches only EndOfStreamException, which is
			// why every header short read becomes EOFInHeaderException.
			using (BinaryReader file = new BinaryReader(new FileStream(filename, FileMode.Open), new UnicodeEncoding(false, false)))
				try
				{
					// ReadBytes can return fewer bytes at end of file, so a short result is turned
					// into EndOfStreamException to reach the outer catch.
					byte[] fileTypeBuffer = file.ReadBytes(fileTypeID.Length);
					if (fileTypeBuffer.Length < fileTypeID.Length) throw new EndOfStreamException();
					char[] fileType = new char[fileTypeBuffer.Length];
					Functional.SetEach(fileType, GetValueAtBuiltIn.Copy, fileTypeBuffer);
					if (new string(fileType) != fileTypeID) throw new TypeIDException(filename);

					// A version greater than the current one gives FutureVersionException; any
					// other mismatch gives UnknownVersionException.
					UInt16 version = file.ReadUInt16();
					if (version > fileTypeVersion) throw new FutureVersionException(filename);
					else if (version != fileTypeVersion) throw new UnknownVersionException(filename);
					// Dimensions are read as signed 32-bit values, so zero or negative values are
					// rejected before any allocation.
					int newWidth = file.ReadInt32(), newHeight = file.ReadInt32();
					if (newWidth <= 0 || newHeight <= 0) throw new UnsupportedDimentionsException(filename);

					// With preserve and fill both false, every cell starts null; Resize still
					// raises its events and may repaint before any data is read.
					Resize(newWidth, newHeight, false, false);
					// A Resize that ran out of memory keeps the old cells, which the data would not fit.
					if (Width != newWidth || Height != newHeight) throw new UnsupportedDimentionsException(filename);
					// The finally repaints even if the cell data ends early, so whatever cells
					// were set before the failure appear on screen.
					try
					{
						try
						{
							// Writing straight into the array bypasses the indexer, so cells are
							// not drawn one at a time; the cell-set event is raised before each
							// byte is read.
							Functional.SetEach(cells, delegate(int[] i, System.Array a, ref object r, object[] e) {if (cellSetHandlers != null) cellSetHandlers(this, null); return CellType.FromID(file.ReadByte());});
						}
						catch (EndOfStreamException) { throw new EOFInMapDataException(filename); }
					}
					finally { Refresh(); }
				}
				catch (EndOfStreamException) { throw new EOFInHeaderException(filename); }
		}

		#region Screen/Cell conversion utilities.
		/// <summary>
		/// Math.Floor keeps pixels in the left border negative: x = 1 with border 2 and no scroll
		/// gives floor(-1 / 16) = -1, where integer division would round to 0.
		/// </summary>
		public int GetCellCoordX(int x)
		{ return (int)Math.Floor((double)(x - borderWidth - panel.AutoScrollPosition.X) / cellWidth); }
		public int GetCellCoordY(int y)
		{ return (int)Math.Floor((double)(y - borderWidth - panel.AutoScrollPosition.Y) / cellHeight); }

		/// <summary>Converts a pixel coordinate to a corisponding cell coordinate and save the result to cellCoords.</summary>
		public void GetCellCoords(ref Point cellCoords, int pixelX, int pixelY)
		{
			// cellCoords is passed by ref so the caller's Point is updated in place.
			cellCoords.X = GetCellCoordX(pixelX);
			cellCoords.Y = GetCellCoordY(pixelY);
		}
		/// <summary>Converts a pixel coordinate to a corisponding cell coordinate.</summary>
		public void ConvertToCellCoords(ref Point coord)
		{ coord.X = GetCellCoordX(coord.X); coord.Y = GetCellCoordY(coord.Y); }
		#endregion Screen/Cell conversion utilities.
	}
}
