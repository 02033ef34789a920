// The look-up pop-ups (comm_*.aspx) hand the chosen row back to the window that opened them: each
// value of the row's Selecciona call goes into the opener's field named at the same place in the
// page's Campos (where the opener has that field), then the pop-up closes.
function Selecciona() {
    var f = window.opener.document.Form1;
    for (var i = 0; i < arguments.length; i++) {
        if (f[Campos[i]]) f[Campos[i]].value = arguments[i];
    }
    window.close();
    return false;
}
