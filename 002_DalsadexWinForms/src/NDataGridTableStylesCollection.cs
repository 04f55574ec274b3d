using System;
using System.ComponentModel.Design;
using System.Windows.Forms;
using System.Drawing.Design;

namespace Dalsadex.WinForms
{
	/// <summary>
	/// Proporciona un editor de colecciones para las colecciones de objetos <see cref="T:DataGridTableStyle"/>.
	/// </summary>
	public class NDataGridTableStylesCollection : CollectionEditor
	{
		public NDataGridTableStylesCollection(Type type) : base(type)
		{
		}
		/// <summary>
		/// The designer offers only NDataGridTableStyle when a table style is added.
		/// </summary>
		protected override Type[] CreateNewItemTypes()
		{
			Type[] ret=new Type[1];
			ret[0]=typeof(NDataGridTableStyle);
			return ret;
		}
	}
}
