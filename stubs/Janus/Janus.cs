// Stand-in for the Janus WinForms control suite: frmCU.cs imports these namespaces but uses none
// of their types, so they are only declared, empty.
namespace Janus.Windows.EditControls { }
namespace Janus.Windows.GridEX { }
namespace Janus.Windows.GridEX.EditControls { }
