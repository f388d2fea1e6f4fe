/*
 * Per-user console settings keyed by the membership user's provider key. Read returns defaults for
 * an anonymous request and otherwise loads the stored settings. Property setters go through
 * SetValue, and Modified combines the base flag with the nested match-colors settings.
 */
using System.Runtime.Serialization;
using System.Web.Security;
using EvneNo.Server.Data.Processing;

namespace EvneNo.Console.Processing {
  [DataContract(Name = "Settings", Namespace = "http://www.evneno.com")]
  public class ProfileSettings : WebProfileSettings {

    protected static string GetUserId() {
      var user = Membership.GetUser();
      return user == null ? null : user.ProviderUserKey.ToString();
    }

    public static new ProfileSettings Read() {
      var userId = GetUserId();
      // With no logged-in user, fresh defaults are returned and nothing is loaded.
      return userId == null ? new ProfileSettings() : Read<ProfileSettings>(userId);
    }

    public ProfileSettings() {
      this.useFirstMatchesTime = true;
      this.displayMatchesLocalTime = true;
    }

    protected override string GetId() {
      return GetUserId();
    }

    protected override void Init() {
      if (this.matchColors == null) {
        this.matchColors = new MatchColorsProfileSettings();
      }
    }

    public override bool Save() {
      return base.Save<ProfileSettings>();
    }

    bool useFirstMatchesTime;

    /// <summary>
    /// EmitDefaultValue is false, so a false value is left out of the serialized form.
    /// </summary>
    [DataMember(EmitDefaultValue = false)]
    public bool UseFirstMatchesTime {
      get { return this.useFirstMatchesTime; }
      set { this.SetValue("UseFirstMatchesTime", ref this.useFirstMatchesTime, value); }
    }

    bool displayMatchesLocalTime;

    [DataMember()]
    public bool DisplayDataLocalTime {
      get { return this.displayMatchesLocalTime; }
      set { this.SetValue("DisplayMatchesLocalTime", ref this.displayMatchesLocalTime, value); }
    }


    MatchColorsProfileSettings matchColors;

    [DataMember()]
    public MatchColorsProfileSettings MatchColors {
      get { return this.matchColors; }
      // Null is replaced with an empty settings object, so Modified and other callers always find
      // a value.
      set { this.matchColors = value ?? new MatchColorsProfileSettings(); }
    }

    public override bool Modified {
      // A missing match-colors object counts as modified. Clearing the flag also clears it on the
      // nested settings, while setting it true touches only the base flag.
      get { return base.Modified || this.matchColors == null || this.matchColors.Modified; }
      set {
        base.Modified = value;
        if (!value) {
          this.matchColors.Modified = false;
        }
      }
    }

  }
}
