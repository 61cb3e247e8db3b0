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

// A box over the page (placed by place) with its title; the caller adds the rest and puts it on the page.
function FnBox(id, place, title) {
    var box = document.createElement('div');
    box.id = id;
    box.setAttribute('style', 'position:fixed;' + place + ';background:#fff;border:2px solid #336;' +
                              'padding:12px;z-index:1000;box-shadow:4px 4px 8px #888');
    var head = document.createElement('div');
    head.setAttribute('style', 'font-weight:bold;margin-bottom:8px');
    head.appendChild(document.createTextNode(title));
    box.appendChild(head);
    return box;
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

    var box = FnBox('TTMsgBox', 'left:30%;top:25%;width:40%', title || 'Message');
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

    // Get Draft, Get Unauthorised and History first open the list of the screen's records (FnGHUList).
    Press: function (letter) {
        FnHdnValue('PrevToolTxt', FnHdnValue('ToolTxt'));
        FnHdnValue('ToolTxt', letter);
        if ('GUH'.indexOf(letter) >= 0 && document.getElementById('btnGHUHidden')) {
            FnGHUList(letter);
        } else {
            FnPostBtn('btnToolHidden');
        }
    }
};

// The list of Get Draft (G), Get Unauthorised (U) or History (H): the rows come from /Includes/TTList.ashx, which
// reads the screen's fields, locked ones included. Picking a row puts its id in HDN_HDU_PK_ID; closing the list without a pick sets
// HdnErrMsgvalue to '1'. Either way btnGHUHidden posts the page back.
function FnGHUList(letter) {
    var data = new FormData(document.forms[0]);
    var els = document.forms[0].elements;
    for (var i = 0; i < els.length; i++) {
        if (els[i].disabled && els[i].name) data.append(els[i].name, els[i].value);   // a locked key is still on the screen
    }
    data.append('PAGE', window.location.pathname);
    data.append('ACT', letter);
    var req = new XMLHttpRequest();
    req.open('POST', '/Includes/TTList.ashx');
    req.onload = function () {
        var rows = req.responseXML ? req.responseXML.getElementsByTagName('ROW') : [];
        var box = FnBox('TTListBox', 'left:20%;top:15%;width:60%;max-height:70%;overflow:auto', objTB.names[letter]);
        var pick = function (id, answer) {
            box.parentNode.removeChild(box);
            if (id !== null) FnHdnValue('HDN_HDU_PK_ID', id);
            FnHdnValue('HdnErrMsgvalue', answer);
            FnPostBtn('btnGHUHidden');
        };
        if (rows.length == 0) {
            var empty = { G: 'No drafts', U: 'No records awaiting authorisation', H: 'No history' };
            box.appendChild(document.createTextNode(req.status == 200 ? empty[letter] : 'The list could not be read'));
        } else {
            var tbl = document.createElement('table');
            tbl.setAttribute('border', '1');
            tbl.setAttribute('cellspacing', '0');
            var tr = tbl.insertRow(-1);
            for (var c = 0; c < rows[0].childNodes.length; c++) tr.insertCell(-1).outerHTML = '<th>' + rows[0].childNodes[c].nodeName + '</th>';
            for (var r = 0; r < rows.length; r++) {
                tr = tbl.insertRow(-1);
                tr.style.cursor = 'pointer';
                tr.onclick = (function (id) { return function () { pick(id, ''); }; })(rows[r].getAttribute('ID'));
                for (c = 0; c < rows[r].childNodes.length; c++) tr.insertCell(-1).appendChild(document.createTextNode(rows[r].childNodes[c].textContent));
            }
            box.appendChild(tbl);
        }
        var close = document.createElement('input');
        close.type = 'button';
        close.value = 'Close';
        close.setAttribute('style', 'display:block;margin-top:12px;min-width:60px');
        close.onclick = function () { pick(null, '1'); };
        box.appendChild(close);
        document.body.appendChild(box);
        close.focus();
    };
    req.send(data);
}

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
