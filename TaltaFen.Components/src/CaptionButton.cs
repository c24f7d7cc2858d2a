using System.ComponentModel;

namespace TaltaFen.Components
{
	/// <summary>
	/// Eine Schaltfläche in der Titelleiste eines Formulars, die von einer <see cref="CaptionButtonPlus" /> verwaltet wird.
	/// </summary>
	[ToolboxItem(false)]
	public class CaptionButton : Component
	{
		private int i_ImageIndex = -1;

		/// <summary>
		/// The CaptionButtonPlus that shows this button. It is set when that component hooks its form.
		/// </summary>
		internal CaptionButtonPlus cbp_Owner = null;

		/// <summary>
		/// Ruft den Index des Bildes in der ImageList des Besitzers ab oder legt diesen fest. Das Setzen zeichnet die Titelleiste neu.
		/// </summary>
		[DefaultValue(-1)]
		public int ImageIndex
		{
			get { return i_ImageIndex; }
			set
			{
				i_ImageIndex = value;
				if (cbp_Owner != null)
				{
					cbp_Owner.Repaint();
				}
			}
		}
	}
}
