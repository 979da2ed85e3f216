// The desktop tool's browser control (Top.aspx's `fso`, VeldeLix.ThridHandler, made where ClsPub.HasActiveX) keeps the
// login it was handed (SetLogin(uid, password hash, name)). setpsw(win, psw): 364's new password hash to the control of
// window win; no window or no control (a browser without the desktop tool): nothing to tell.
function setpsw(win, psw) {
    var fso = win && win.fso;
    if (fso) fso.SetLogin(win.document.getElementById("ipcid").value, psw, "");
}
