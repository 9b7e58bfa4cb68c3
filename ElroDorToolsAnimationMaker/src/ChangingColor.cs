using System.Drawing;
using static ElroDor.Tools.Common.CommonTools;

namespace ElroDor.Tools.AnimationMaker
{
	/// <summary>
	/// A Color member whose channels A, R, G and B can be read and written by name on their own, so
	/// that IntegerAnimation and BackgroundIntegerAnimation can animate one channel. Each write
	/// reads the whole colour, changes one channel and writes it back under a lock, as the
	/// channels may run on four threads at once.
	/// </summary>
	public class ChangingColor : StringMember<Color>
	{
		public int A
		{
			get
			{
				return this.Value.A;
			}
			set
			{
				lock (this)
				{
					Color c = this.Value;
					this.Value = Color.FromArgb(value, c.R, c.G, c.B);
				}
			}
		}

		public int R
		{
			get
			{
				return this.Value.R;
			}
			set
			{
				lock (this)
				{
					Color c = this.Value;
					this.Value = Color.FromArgb(c.A, value, c.G, c.B);
				}
			}
		}

		public int G
		{
			get
			{
				return this.Value.G;
			}
			set
			{
				lock (this)
				{
					Color c = this.Value;
					this.Value = Color.FromArgb(c.A, c.R, value, c.B);
				}
			}
		}

		public int B
		{
			get
			{
				return this.Value.B;
			}
			set
			{
				lock (this)
				{
					Color c = this.Value;
					this.Value = Color.FromArgb(c.A, c.R, c.G, value);
				}
			}
		}
	}
}
