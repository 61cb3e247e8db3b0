// Client script of the screens: navigation, the message box, the toolbar and the calls that the
// pages emit from the server (FnDispMsg, FnAfterTBaction, objTB, FnExecuteTasks, FnTaskGroupsProp).

function FnLinkUp(url) {
    window.location.href = url;
}

function FnSessionEnded() {
    alert('Your session has ended. Please log in again.');
    window.location.href = '/UI_login.aspx';
}

function fnOnProcessStart() {
    var sb = document.getElementById('sbProcess');
    if (sb) sb.innerHTML = 'Processing...';
    var tb = document.getElementById('TTToolBar');
    if (tb) {
        var btns = tb.getElementsByTagName('input');
        for (var i = 0; i < btns.length; i++) btns[i].disabled = true;
    }
}

function fnOnProcessEnd() {
    var sb = document.getElementById('sbProcess');
    if (sb) sb.innerHTML = '';
}

// Posts the page back through one of its hidden server buttons, as a click on it does.
function FnPostBtn(id) {
    var btn = document.getElementById(id);
    if (!btn) return false;
    fnOnProcessStart();
    btn.click();
    return true;
}

function FnHdnValue(id, value) {
    var el = document.getElementById(id);
    if (!el) return '';
    if (value !== undefined) el.value = value;
    return el.value;
}

// The message box. xml is an ERRMSG block; its first MSGVALUE is shown. btnType is 'ok' or 'yesno';
// defFocus names the button that takes the focus; extra is a further line of text. Closing the box
// tells the page the answer: HdnErrMsgvalue = 'Y', 'N' or '' (ok), then a click on btnHdnErrMsg.
function FnDispMsg(xml, a, b, btnType, title, modal, defFocus, defEvent, extra) {
    var text = xml;
    try {
        var doc = new DOMParser().parseFromString(xml, 'text/xml');
        var nodes = doc.getElementsByTagName('MSGVALUE');
        if (doc.getElementsByTagName('parsererror').length == 0) {
            text = nodes.length > 0 ? nodes[0].textContent : '';
        }
    } catch (e) { }
    if (extra) text = text + '\n' + extra;

    var box = document.createElement('div');
    box.id = 'TTMsgBox';
    box.setAttribute('style', 'position:fixed;left:30%;top:25%;width:40%;background:#fff;border:2px solid #336;' +
                              'padding:12px;z-index:1000;box-shadow:4px 4px 8px #888');
    var head = document.createElement('div');
    head.setAttribute('style', 'font-weight:bold;margin-bottom:8px');
    head.appendChild(document.createTextNode(title || 'Message'));
    box.appendChild(head);
    var body = document.createElement('div');
    body.id = 'TTMsgText';
    body.setAttribute('style', 'white-space:pre-wrap;margin-bottom:12px');
    body.appendChild(document.createTextNode(text));
    box.appendChild(body);

    var answers = (String(btnType).toLowerCase() == 'yesno') ? [['yes', 'Yes', 'Y'], ['no', 'No', 'N']] : [['ok', 'OK', '']];
    var focusBtn = null;
    for (var i = 0; i < answers.length; i++) {
        var btn = document.createElement('input');
        btn.type = 'button';
        btn.value = answers[i][1];
        btn.setAttribute('style', 'margin-right:8px;min-width:60px');
        btn.onclick = (function (answer) {
            return function () {
                box.parentNode.removeChild(box);
                FnHdnValue('HdnErrMsgvalue', answer);
                FnPostBtn('btnHdnErrMsg');
            };
        })(answers[i][2]);
        box.appendChild(btn);
        if (String(defFocus).toLowerCase() == answers[i][0] || !focusBtn) focusBtn = btn;
    }
    document.body.appendChild(box);
    focusBtn.focus();
}

// After a toolbar action that ended with a Process message: the toolbar shows the screen again.
function FnAfterTBaction(scrType) {
    objTB.Build(scrType);
    objTB.fnChangeTBBtn(scrType);
}

// The toolbar: one button per letter that the screen allows (part 4 of HdnPageQryStrVal, the ACR of
// the query string). Pressing one puts its letter in ToolTxt and posts back through btnToolHidden.
var objTB = {
    names: { N: 'Add', M: 'Modify', D: 'Delete', V: 'View', F: 'Draft', C: 'Confirm', A: 'Approve', R: 'Reject',
             L: 'Clear', Z: 'Cancel', P: 'Print', H: 'History', G: 'Get Draft', U: 'Get Unauthorised', E: 'Execute' },

    Build: function (scrType) {
        var tb = document.getElementById('TTToolBar');
        if (!tb) return;
        var parts = FnHdnValue('HdnPageQryStrVal').split('|');
        var acr = parts.length > 3 ? parts[3] : FnHdnValue('HdnStrTag');
        tb.innerHTML = '';
        for (var i = 0; i < acr.length; i++) {
            var letter = acr.charAt(i);
            if (!this.names[letter]) continue;
            var btn = document.createElement('input');
            btn.type = 'button';
            btn.id = 'TB_' + letter;
            btn.value = this.names[letter];
            btn.title = letter;
            btn.onclick = (function (l) { return function () { objTB.Press(l); }; })(letter);
            tb.appendChild(btn);
        }
        tb.setAttribute('data-built', 'Y');
    },

    // Marks the button of the current action (ToolTxt).
    fnChangeTBBtn: function (scrType) {
        var tb = document.getElementById('TTToolBar');
        if (!tb) return;
        var current = FnHdnValue('ToolTxt');
        var btns = tb.getElementsByTagName('input');
        for (var i = 0; i < btns.length; i++) {
            btns[i].disabled = false;
            btns[i].style.fontWeight = (btns[i].title == current) ? 'bold' : 'normal';
        }
    },

    Press: function (letter) {
        FnHdnValue('PrevToolTxt', FnHdnValue('ToolTxt'));
        FnHdnValue('ToolTxt', letter);
        FnPostBtn('btnToolHidden');
    }
};

// Runs a task that the object manager named in evTaskName, when the page defines a function of that name.
function FnExecuteTasks(task) {
    if (typeof window[task] == 'function') window[task]();
}

// Sets the state of one control as the object manager asks: each flag is 'true', 'false' or '' (unchanged).
function FnTaskGroupsProp(ctl, enable, visible, readOnly, rowHide, clear) {
    var el = document.getElementById(ctl);
    if (!el) return;
    if (enable != '') el.disabled = (enable == 'false');
    if (visible != '') el.style.display = (visible == 'false') ? 'none' : '';
    if (readOnly != '') el.readOnly = (readOnly == 'true');
    if (rowHide != '') {
        var tr = el;
        while (tr && tr.tagName != 'TR') tr = tr.parentNode;
        if (tr) tr.style.display = (rowHide == 'true') ? 'none' : '';
    }
    if (clear == 'true' && el.value !== undefined) el.value = '';
}

// The toolbar of a screen that did not build it from the server in this response.
window.addEventListener('load', function () {
    var tb = document.getElementById('TTToolBar');
    if (tb && tb.getAttribute('data-built') != 'Y') {
        objTB.Build(FnHdnValue('HdnScrType'));
        objTB.fnChangeTBBtn(FnHdnValue('HdnScrType'));
    }
});
