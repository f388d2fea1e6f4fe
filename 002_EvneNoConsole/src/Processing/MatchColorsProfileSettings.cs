/*
 * Profile settings holding one RGB colour per match action, serialized as the "MatchColors" data
 * contract. The constructor applies the defaults through Reset, and each property setter reports
 * its own name through SetValue.
 */
using System;
using System.Runtime.Serialization;
using EvneNo.Config;
using System.Drawing;
using EvneNo.Console.Web;

namespace EvneNo.Console.Processing
{
	[DataContract(Name = "MatchColors", Namespace = "http://www.evneno.example")]
	public class MatchColorsProfileSettings : ProfileSettingsBase
	{
		public MatchColorsProfileSettings()
		{
			Reset();

			// Modified is cleared so the defaults applied by Reset do not count as a user change.
			Modified = false;
		}

		public void Reset()
		{
			this.None = GetColorForAction(MatchActionColor.Red);
			this.Quarantine = GetColorForAction(MatchActionColor.Orange);
			this.Scrub = GetColorForAction(MatchActionColor.Green);
			this.Secure = GetColorForAction(MatchActionColor.Green);
			this.Shred = GetColorForAction(MatchActionColor.Green);
			this.Ignore = GetColorForAction(MatchActionColor.DarkGray);
			this.Recycle = GetColorForAction(MatchActionColor.Brown);
			this.DefaultColor = GetColorForAction(MatchActionColor.Default);
		}

		public static int GetColorForAction(MatchActionColor color)
		{
			// The enum name is looked up as a known colour, and the mask drops alpha to leave
			// 0xRRGGBB; for example, Red is 0xFFFF0000 and becomes 0xFF0000. A name that is not a
			// known colour yields 0.
			return Color.FromName(color.ToString()).ToArgb() & 0x00FFFFFF;
		}

		/// <summary>
		/// Because of EmitDefaultValue false, a colour of 0 (black) is left out of the output, and
		/// DataContractSerializer does not run the constructor, so an omitted member reads back as
		/// 0.
		/// </summary>
		[DataMember(EmitDefaultValue = false)]
		public int None
		{
			get { return none; }
			set { this.SetValue("None", ref none, value); }
		}

		private int none;

		[DataMember(EmitDefaultValue = false)]
		public int Quarantine
		{
			get { return quarantine; }
			set { this.SetValue("Quarantine", ref quarantine, value); }
		}

		private int quarantine;

		[DataMember(EmitDefaultValue = false)]
		public int Scrub
		{
			get { return scrub; }
			set { this.SetValue("Scrub", ref scrub, value); }
		}

		private int scrub;

		[DataMember(EmitDefaultValue = false)]
		public int Secure
		{
			get { return secure; }
			set { this.SetValue("Secure", ref secure, value); }
		}

		private int secure;

		[DataMember(EmitDefaultValue = false)]
		public int Shred
		{
			get { return shred; }
			set { this.SetValue("Shred", ref shred, value); }
		}

		private int shred;

		[DataMember(EmitDefaultValue = false)]
		public int DefaultColor
		{
			get { return defaultColor; }
			set { this.SetValue("DefaultColor", ref defaultColor, value); }
		}

		private int defaultColor;

		[DataMember(EmitDefaultValue = false)]
		public int Ignore
		{
			get { return ignore; }
			set { this.SetValue("Ignore", ref ignore, value); }
		}

		private int ignore;

		[DataMember(EmitDefaultValue = false)]
		public int Recycle
		{
			get { return recycle; }
			set { this.SetValue("Recycle", ref recycle, value); }
		}

		private int recycle;
	}
}
