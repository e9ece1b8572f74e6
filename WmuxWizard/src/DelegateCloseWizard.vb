' The delegate through which CWizardMgr and CWizardMgr2000 close their wizard off the UI thread
' (BeginInvoke with a callback, then EndInvoke): a parameterless Sub, as their CloseWizard is.
Public Delegate Sub DelegateCloseWizard()
