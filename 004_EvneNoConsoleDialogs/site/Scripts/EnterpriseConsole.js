// The console's client script (~/Scripts/EnterpriseConsole.js, registered by Default.aspx). A placeholder: no JavaScript library is written.
