using System.Web.UI;

namespace EvneNo.Console.Web {

  /// <summary>
  /// Creates a naming container for each window dialog.
  /// </summary>
  public class DialogContentContainer : Control, INamingContainer {
    public DialogContentContainer(string dialogId) {
      this.DialogId = dialogId;
    }

    public string DialogId { get; private set; }
  }
}
