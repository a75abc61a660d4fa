/*
 * Shows the wait cursor until Dispose restores the cursor captured at construction; meant for
 * using blocks.
 */
using System;
using System.Windows.Forms;

namespace GardeFen.DesignConfigAddin
{
	public class WaitCursor : IDisposable
	{
		private Cursor _previousCursor;

		public WaitCursor()
		{
			_previousCursor = Cursor.Current;
			Cursor.Current = Cursors.WaitCursor;
		}

		public void Dispose()
		{
			Cursor.Current = _previousCursor;
		}
	}
}
