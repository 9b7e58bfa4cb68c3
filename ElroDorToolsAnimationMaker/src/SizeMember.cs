using System.Drawing;
using static ElroDor.Tools.Common.CommonTools;

namespace ElroDor.Tools.AnimationMaker
{
	/// <summary>
	/// A Size member whose Width and Height can be read and written by name on their own, so that
	/// IntegerAnimation can animate one of them. Each write reads the whole Size, changes one part
	/// and writes it back; the lock keeps two threads animating both parts from losing a write.
	/// </summary>
	public class SizeMember : StringMember<Size>
	{
		public int Width
		{
			get
			{
				return this.Value.Width;
			}
			set
			{
				lock (this)
				{
					this.Value = new Size(value, this.Value.Height);
				}
			}
		}

		public int Height
		{
			get
			{
				return this.Value.Height;
			}
			set
			{
				lock (this)
				{
					this.Value = new Size(this.Value.Width, value);
				}
			}
		}
	}
}
