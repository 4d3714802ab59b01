// FAS.js - client script of the FAS screens: navigation, the message box, the toolbar,
// the task/group properties the OM sends, and the client side of the Grid, TTSelector and
// TTTreeView controls (src/Framework/Controls). Every screen's markup includes this file.

// ---------------------------------------------------------------------------
// Helpers
// ---------------------------------------------------------------------------

function FnGetEl(id) {
    return document.getElementById(id);
}

// The usual control prefixes of the screens: a field named BrID is TXTBrID, DrAmt is TTNDrAmt...
var arrFASPrefixes = ['', 'TXT', 'TTN', 'TTC', 'TTD', 'CBO', 'CHK', 'MUL', 'HDN', 'LBL', 'GRD'];

// Finds a control by its id or by its name with one of the usual prefixes.
function FnGetCtl(name) {
    var i, el;
    for (i = 0; i < arrFASPrefixes.length; i++) {
        el = FnGetEl(arrFASPrefixes[i] + name);
        if (el) return el;
    }
    return null;
}

// Clicks a (hidden) button of the page, which posts the form back.
function FnClick(id) {
    var el = FnGetEl(id);
    if (el) el.click();
}

function FnSetVal(id, value) {
    var el = FnGetEl(id);
    if (el) el.value = value;
}

function FnXmlEsc(s) {
    return String(s).replace(/&/g, '&amp;').replace(/</g, '&lt;').replace(/>/g, '&gt;').replace(/"/g, '&quot;');
}

function FnHtmlEsc(s) {
    return FnXmlEsc(s);
}

function FnParseXml(text) {
    var doc;
    if (!text) return null;
    try {
        doc = new DOMParser().parseFromString(text, 'text/xml');
    } catch (e) {
        return null;
    }
    if (!doc || !doc.documentElement || doc.getElementsByTagName('parsererror').length > 0) return null;
    return doc;
}

function FnSplitList(text) {
    var arr = [], parts, i;
    if (!text) return arr;
    parts = String(text).split(',');
    for (i = 0; i < parts.length; i++) {
        if (parts[i].replace(/^\s+|\s+$/g, '') !== '') arr.push(parts[i].replace(/^\s+|\s+$/g, ''));
    }
    return arr;
}

// ---------------------------------------------------------------------------
// Navigation, session, processing state
// ---------------------------------------------------------------------------

function FnLinkUp(url) {
    window.location.href = url;
}

// Home opens the main menu and Logout signs out (UI_MainMenu.aspx?SignOut=Y), as BtnClose's FnLinkUp does.
document.addEventListener('click', function (e) {
    var id = e.target ? e.target.id : '';
    if (id === 'BtnHome') FnLinkUp('/UI_MainMenu.aspx');
    else if (id === 'BtnLogout') FnLinkUp('/UI_MainMenu.aspx?SignOut=Y');
});

function openWindow(url) {
    return window.open(url, '_blank', 'width=800,height=600,resizable=yes,scrollbars=yes');
}

// A modal dialog page (once showModalDialog) opened as a window: it reads window.dialogArguments
// (args) and sets window.returnValue before it closes; fnDone(returnValue) is called then. A
// pop-up blocker stops a window that no click opened: then a click on a button here opens it.
function FnShowDialog(url, args, fnDone) {
    var win = openWindow(url), timer, div;
    if (!win) {
        div = document.createElement('div');
        div.className = 'fasMsg';
        div.innerHTML = '<input type="button" id="btnFASDialog" value="Open ' + FnHtmlEsc(url) + '">';
        div.firstChild.onclick = function () { div.parentNode.removeChild(div); FnShowDialog(url, args, fnDone); };
        document.body.appendChild(div);
        return;
    }
    win.dialogArguments = args;
    timer = setInterval(function () {
        if (win.closed) clearInterval(timer);
        else if (win.document.URL !== 'about:blank' && !win.fasDone) {
            win.fasDone = true;
            win.addEventListener('pagehide', function () { if (win.returnValue !== undefined) fnDone(win.returnValue); });
        }
    }, 100);
}

function FnSessionEnded() {
    FnLinkUp('/UI_login.aspx');
}

var blnFASBusy = false;

function fnOnProcessStart() {
    var el = FnGetEl('sbProcess');
    blnFASBusy = true;
    if (document.body) document.body.style.cursor = 'wait';
    if (el) el.innerHTML = 'Processing...';
}

function fnOnProcessEnd() {
    var el = FnGetEl('sbProcess');
    blnFASBusy = false;
    if (document.body) document.body.style.cursor = '';
    if (el) el.innerHTML = '';
}

// Client tasks the OM names (evTaskName). A screen may define a function of the task's name,
// or its own FnExecuteTasks, which replaces this one.
function FnExecuteTasks(task) {
    if (typeof window[task] === 'function') window[task]();
}

// ---------------------------------------------------------------------------
// Message box
// FnDispMsg(msgXml, '', '', btnType, title, modal, defFocus, defEvent, extraMsg)
// msgXml is the server's <ERRMSG> message; the MSGVALUE texts are shown. btnType is ok,
// yesno, okcancel or yesnocancel. The answer goes to HdnErrMsgvalue (yes "Y", no "N",
// cancel "C", ok "") and btnHdnErrMsg is clicked, which posts it back.
// ---------------------------------------------------------------------------

function FnMsgText(msg) {
    var doc = FnParseXml(msg), nodes, arr = [], i;
    if (!doc) return msg;
    nodes = doc.getElementsByTagName('MSGVALUE');
    for (i = 0; i < nodes.length; i++) {
        if (nodes[i].textContent !== '') arr.push(nodes[i].textContent);
    }
    if (arr.length === 0) return doc.documentElement.textContent;
    return arr.join('\n');
}

function FnIsBtnType(s) {
    return /^(ok|yesno|okcancel|yesnocancel)$/i.test(s || '');
}

function FnDispMsg(msg, a2, a3, btnType, title, modal, defFocus, defEvent, extraMsg) {
    var div, html, btns, i, text, focusId;
    // A few screens pass the button type in another place; the first known one is used.
    if (!FnIsBtnType(btnType)) {
        if (FnIsBtnType(defFocus)) btnType = defFocus;
        else if (FnIsBtnType(defEvent)) btnType = defEvent;
        else btnType = 'ok';
    }
    btnType = btnType.toLowerCase();
    text = FnMsgText(msg);
    // The last argument is an extra sentence on some screens (the child page question) and a
    // code on others; only a sentence is shown.
    if (extraMsg && /\S\s+\S/.test(extraMsg)) text += '\n' + extraMsg;

    div = FnGetEl('divFASMsg');
    if (div) div.parentNode.removeChild(div);
    div = document.createElement('div');
    div.id = 'divFASMsg';
    div.className = 'fasMsg';
    html = '<div class="fasMsgTitle">' + FnHtmlEsc(title || 'Alert') + '</div>' +
           '<div id="divFASMsgText" class="fasMsgText">' + FnHtmlEsc(text).replace(/\n/g, '<br>') + '</div><div class="fasMsgBtns">';
    btns = { ok: ['ok'], yesno: ['yes', 'no'], okcancel: ['ok', 'cancel'], yesnocancel: ['yes', 'no', 'cancel'] }[btnType];
    for (i = 0; i < btns.length; i++) {
        html += '<input type="button" id="msg_' + btns[i] + '" value="' + btns[i].charAt(0).toUpperCase() + btns[i].substr(1) +
                '" onclick="FnMsgAnswer(\'' + btns[i] + '\')">';
    }
    div.innerHTML = html + '</div>';
    (document.body || document.documentElement).appendChild(div);
    focusId = 'msg_' + String(defFocus || '').toLowerCase();
    if (FnGetEl(focusId)) FnGetEl(focusId).focus();
    else FnGetEl('msg_' + btns[0]).focus();
}

function FnMsgAnswer(answer) {
    var div = FnGetEl('divFASMsg');
    var value = { yes: 'Y', no: 'N', cancel: 'C', ok: '' }[answer];
    if (div) div.parentNode.removeChild(div);
    FnSetVal('HdnErrMsgvalue', value);
    if (FnGetEl('btnHdnErrMsg')) {
        fnOnProcessStart();
        FnClick('btnHdnErrMsg');
    }
}

// The GetIt box: Enter sends what was typed (ACRONYM~MODE~KEY...) by clicking btnGetIt.
document.addEventListener('keydown', function (e) {
    if (e.target && e.target.id === 'txtGetIt' && e.keyCode === 13) {
        e.preventDefault();
        fnOnProcessStart();
        FnClick('btnGetIt');
    }
});

// Called after a toolbar action's message: the toolbar is drawn again for the screen type.
function FnAfterTBaction(scrType) {
    objTB.Build(scrType);
    objTB.fnChangeTBBtn(scrType);
}

// ---------------------------------------------------------------------------
// Task group properties sent by the OM (TBLOMTASK):
// FnTaskGroupsProp(ctlId, enable, visible, readonly, rowhide, clear)
// Each flag is true/yes/y/1 or false/no/n/0; an empty flag leaves the control as it is.
// rowhide hides (or shows again) the table row holding the control.
// ---------------------------------------------------------------------------

function FnFlag(v) {
    v = String(v || '').toLowerCase();
    if (v === 'true' || v === 'yes' || v === 'y' || v === '1') return true;
    if (v === 'false' || v === 'no' || v === 'n' || v === '0') return false;
    return null;
}

function FnClearCtl(el) {
    var tag = el.tagName.toLowerCase();
    if (tag === 'select') el.selectedIndex = 0;
    else if (el.type === 'checkbox' || el.type === 'radio') el.checked = false;
    else if (tag === 'input' || tag === 'textarea') el.value = '';
    else if (el.getAttribute('data-fasgrid')) FnGrdClear(el.id);
}

function FnTaskGroupsProp(ctlId, enable, visible, readonly, rowhide, clear) {
    var el = FnGetCtl(ctlId), f, row;
    if (!el) return;
    f = FnFlag(enable);
    if (f !== null) {
        if (el.getAttribute('data-fasgrid')) FnGrdEnable(el.id, f);
        else el.disabled = !f;
    }
    f = FnFlag(visible);
    if (f !== null) el.style.display = f ? '' : 'none';
    f = FnFlag(readonly);
    if (f !== null && 'readOnly' in el) el.readOnly = f;
    f = FnFlag(rowhide);
    if (f !== null) {
        row = el.parentNode;
        while (row && row.tagName && row.tagName.toLowerCase() !== 'tr') row = row.parentNode;
        if (row && row.tagName) row.style.display = f ? 'none' : '';
    }
    if (FnFlag(clear) === true) FnClearCtl(el);
}

// ---------------------------------------------------------------------------
// Toolbar. objTB.Build(scrType) draws the buttons of the current mode into divToolBar;
// a button puts its action code in ToolTxt (and the mode it was pressed in in PrevToolTxt)
// and clicks btnToolHidden; only the actions of the menu row's rights (HdnStrTag, where the page
// has one) are drawn. objTB.fnChangeTBBtn(scrType) applies the server's
// HdnDynTlBrChange ("<action>#<code>|Y:<code>|N:...#..."): for the current action, Y shows
// and N hides a button. Buttons have the ids tb_<code>. divToolBar may carry
// data-buttons="N,M,..." to keep only those codes.
// ---------------------------------------------------------------------------

var objTB = {
    scrType: '',
    mode: '',
    labels: {
        N: 'Add', M: 'Modify', D: 'Delete', V: 'View', F: 'Draft', C: 'Confirm', Z: 'Cancel',
        L: 'Clear', P: 'Print', A: 'Approve', R: 'Reject', H: 'History', G: 'Get Draft',
        U: 'Get Unauthorised', E: 'Execute'
    },
    order: 'NMDVGUHFCARLEPZ',
    // Buttons of each mode. The mode is the action in ToolTxt; other actions (C, F, A, R, D,
    // L, P, E) keep the mode they were pressed in.
    modes: {
        '': 'NMDVGUHEP',
        Z: 'NMDVGUHEP',
        N: 'CFLZ',
        M: 'CFLZ',
        G: 'CFLZ',
        U: 'ARZ',
        H: 'PZ',
        V: 'NMDGUHEPZ'
    },

    fnMode: function () {
        var el = FnGetEl('ToolTxt'), prev = FnGetEl('PrevToolTxt');
        var cur = el ? el.value.replace(/\s/g, '') : '';
        if (this.modes.hasOwnProperty(cur)) return cur;
        cur = prev ? prev.value.replace(/\s/g, '') : '';
        if (this.modes.hasOwnProperty(cur)) return cur;
        return '';
    },

    Build: function (scrType) {
        var div = FnGetEl('divToolBar'), codes, allow, rights, html = '', i, c;
        if (scrType !== undefined && scrType !== null) this.scrType = scrType;
        this.mode = this.fnMode();
        if (!div) return;
        codes = this.modes[this.mode];
        allow = div.getAttribute('data-buttons');
        rights = FnGetEl('HdnStrTag') ? FnGetEl('HdnStrTag').value : '';
        for (i = 0; i < this.order.length; i++) {
            c = this.order.charAt(i);
            if (allow && FnSplitList(allow).indexOf(c) < 0) continue;
            if (rights && rights.indexOf(c) < 0) continue;
            html += '<input type="button" id="tb_' + c + '" class="tbBtn" value="' + this.labels[c] +
                    '" onclick="objTB.fnClick(\'' + c + '\')"' + (codes.indexOf(c) < 0 ? ' style="display:none"' : '') + '>';
        }
        div.innerHTML = html;
    },

    fnChangeTBBtn: function (scrType) {
        var hdn = FnGetEl('HdnDynTlBrChange'), tool = FnGetEl('ToolTxt'), text, pos, items, i, pair, btn;
        if (scrType !== undefined && scrType !== null) this.scrType = scrType;
        if (!hdn || hdn.value === '') return;
        text = hdn.value;
        pos = text.indexOf('#');
        if (pos < 0) return;
        // Only the newest entry counts, and only while its action is still the current one.
        if (text.substr(0, pos).replace(/\s/g, '') !== (tool ? tool.value.replace(/\s/g, '') : '')) return;
        items = text.substr(pos + 1).split(':');
        for (i = 0; i < items.length; i++) {
            if (items[i].indexOf('#') >= 0 || items[i].indexOf('|') < 0) break;
            pair = items[i].split('|');
            btn = FnGetEl('tb_' + pair[0].replace(/\s/g, ''));
            if (btn) btn.style.display = (pair[1].toUpperCase() === 'N') ? 'none' : '';
        }
    },

    fnClick: function (code) {
        if (blnFASBusy) return;
        FnSetVal('PrevToolTxt', this.mode);
        FnSetVal('ToolTxt', code);
        fnOnProcessStart();
        FnClick('btnToolHidden');
    }
};

// ---------------------------------------------------------------------------
// Grid (WELNONOFRW.FRW.TTTableControl.Grid). Rows live in the hidden fields the control
// renders: <id>_GrdXml (<ROWS><ROW ID=".."><Col>v</Col>..</ROW></ROWS>), <id>_TotXml
// (<TOTALS><Col>sum</Col></TOTALS>), <id>_DelRows (deleted row IDs, comma separated) and
// <id>_RecCnt. btnAddToGRD<Name> (grid id GRD<Name>) adds a row from the entry fields.
// ---------------------------------------------------------------------------

var objFASGrids = {};

function FnGrdInit(id) {
    var div = FnGetEl(id), g, doc, rows, i, j, row, child, btn, f, idPrefix;
    if (!div) return null;
    g = {
        id: id,
        cols: FnSplitList(div.getAttribute('data-columns')),
        fields: FnSplitList(div.getAttribute('data-fields')),
        totals: FnSplitList(div.getAttribute('data-totals')),
        captions: FnSplitList(div.getAttribute('data-captions')),
        enabled: div.getAttribute('data-enabled') !== '0',
        rows: []
    };
    doc = FnParseXml(FnGetEl(id + '_GrdXml').value);
    if (doc) {
        rows = doc.documentElement.getElementsByTagName('ROW');
        for (i = 0; i < rows.length; i++) {
            row = { id: rows[i].getAttribute('ID') || '', names: [], values: {} };
            for (j = 0; j < rows[i].childNodes.length; j++) {
                child = rows[i].childNodes[j];
                if (child.nodeType === 1) {
                    row.names.push(child.nodeName);
                    row.values[child.nodeName] = child.textContent;
                }
            }
            g.rows.push(row);
        }
    }
    // Entry field of each column: the Fields attribute, else found by the usual prefixes
    // (inside a user control, with the same id prefix as the grid's).
    idPrefix = id.substr(0, id.lastIndexOf('GRD') < 0 ? 0 : id.lastIndexOf('GRD'));
    for (i = 0; i < g.cols.length; i++) {
        if (!g.fields[i]) {
            f = null;
            for (j = 1; j < arrFASPrefixes.length - 1 && !f; j++) f = FnGetEl(idPrefix + arrFASPrefixes[j] + g.cols[i]);
            g.fields[i] = f ? f.id : '';
        }
    }
    if (g.totals.length === 0) {
        for (i = 0; i < g.cols.length; i++) {
            if (/^TT[NC]/.test(g.fields[i])) g.totals.push(g.cols[i]);
        }
    }
    objFASGrids[id] = g;
    btn = FnGetEl(id.replace(/GRD([A-Za-z0-9]*)$/, 'btnAddToGRD$1'));
    if (btn && !btn.getAttribute('onclick')) {
        btn.onclick = function () { FnGrdAddRow(id); return false; };
    }
    return g;
}

function FnGrdGet(id) {
    return objFASGrids[id] || FnGrdInit(id);
}

function FnFieldValue(el) {
    var tag;
    if (!el) return '';
    tag = el.tagName.toLowerCase();
    if (el.type === 'checkbox') return el.checked ? 'Y' : 'N';
    if (tag === 'input' || tag === 'select' || tag === 'textarea') return el.value;
    return el.textContent;
}

function FnGrdAddRow(id) {
    var g = FnGrdGet(id), row, i;
    if (!g || !g.enabled) return false;
    row = { id: '', names: [], values: {} };
    for (i = 0; i < g.cols.length; i++) {
        row.names.push(g.cols[i]);
        row.values[g.cols[i]] = FnFieldValue(FnGetEl(g.fields[i]));
    }
    g.rows.push(row);
    FnGrdSave(g);
    return false;
}

function FnGrdDelRow(id, index) {
    var g = FnGrdGet(id), row, del;
    if (!g || !g.enabled || index < 0 || index >= g.rows.length) return false;
    row = g.rows.splice(index, 1)[0];
    if (row.id !== '') {
        del = FnGetEl(id + '_DelRows');
        del.value = del.value === '' ? row.id : del.value + ',' + row.id;
    }
    FnGrdSave(g);
    return false;
}

function FnGrdClear(id) {
    var g = FnGrdGet(id);
    if (!g) return;
    g.rows = [];
    FnSetVal(id + '_DelRows', '');
    FnGrdSave(g);
}

function FnGrdEnable(id, enabled) {
    var g = FnGrdGet(id);
    if (!g) return;
    g.enabled = enabled;
    FnGrdRender(g);
}

// Rows of a grid as objects { ID: .., Col: value, .. }.
function FnGrdGetRows(id) {
    var g = FnGrdGet(id), arr = [], i, j, o;
    if (!g) return arr;
    for (i = 0; i < g.rows.length; i++) {
        o = { ID: g.rows[i].id };
        for (j = 0; j < g.rows[i].names.length; j++) o[g.rows[i].names[j]] = g.rows[i].values[g.rows[i].names[j]];
        arr.push(o);
    }
    return arr;
}

function FnNum(v) {
    var n = parseFloat(String(v || '').replace(/,/g, ''));
    return isNaN(n) ? 0 : n;
}

// Writes rows, totals and count to the hidden fields and draws the table again.
function FnGrdSave(g) {
    var xml = '', tot = '', i, j, r, sum;
    for (i = 0; i < g.rows.length; i++) {
        r = g.rows[i];
        xml += r.id !== '' ? '<ROW ID="' + FnXmlEsc(r.id) + '">' : '<ROW>';
        for (j = 0; j < r.names.length; j++) xml += '<' + r.names[j] + '>' + FnXmlEsc(r.values[r.names[j]]) + '</' + r.names[j] + '>';
        xml += '</ROW>';
    }
    if (g.rows.length > 0) {
        xml = '<ROWS>' + xml + '</ROWS>';
        for (i = 0; i < g.totals.length; i++) {
            sum = 0;
            for (j = 0; j < g.rows.length; j++) sum += FnNum(g.rows[j].values[g.totals[i]]);
            tot += '<' + g.totals[i] + '>' + String(Math.round(sum * 100) / 100) + '</' + g.totals[i] + '>';
        }
        tot = '<TOTALS>' + tot + '</TOTALS>';
    }
    FnSetVal(g.id + '_GrdXml', xml);
    FnSetVal(g.id + '_TotXml', tot);
    FnSetVal(g.id + '_RecCnt', String(g.rows.length));
    FnGrdRender(g);
}

function FnGrdRender(g) {
    var body = FnGetEl(g.id + '_body'), foot = FnGetEl(g.id + '_foot'), html = '', i, j, v, doc, node;
    if (!body) return;
    for (i = 0; i < g.rows.length; i++) {
        html += '<tr>';
        for (j = 0; j < g.cols.length; j++) {
            v = g.rows[i].values[g.cols[j]];
            html += '<td>' + FnHtmlEsc(v === undefined ? '' : v) + '</td>';
        }
        html += '<td>' + (g.enabled ? '<a href="#" id="' + g.id + '_del_' + i + '" onclick="return FnGrdDelRow(\'' + g.id + '\',' + i + ');">Delete</a>' : '') + '</td></tr>';
    }
    body.innerHTML = html;
    if (!foot) return;
    html = '';
    doc = FnParseXml(FnGetEl(g.id + '_TotXml').value);
    if (doc) {
        html = '<tr>';
        for (j = 0; j < g.cols.length; j++) {
            node = doc.documentElement.getElementsByTagName(g.cols[j]);
            html += '<td>' + (node.length > 0 ? FnHtmlEsc(node[0].textContent) : (j === 0 ? 'Total' : '')) + '</td>';
        }
        html += '<td></td></tr>';
    }
    foot.innerHTML = html;
}

// ---------------------------------------------------------------------------
// TTSelector: picks rows (positions kept in <id>_Sel); TTTreeView: picks a node (value kept
// in <id>_Sel, read back as SelectedNode).
// ---------------------------------------------------------------------------

function FnSelPick(id, index) {
    var div = FnGetEl(id), hdn = FnGetEl(id + '_Sel'), rows, sel, pos;
    if (!div || !hdn) return;
    rows = FnGetEl(id + '_tbl').tBodies[0].rows;
    sel = FnSplitList(hdn.value);
    pos = sel.indexOf(String(index));
    if (div.getAttribute('data-fassel') === '2') {
        if (pos >= 0) sel.splice(pos, 1); else sel.push(String(index));
    } else {
        sel = [String(index)];
    }
    for (pos = 0; pos < rows.length; pos++) rows[pos].className = sel.indexOf(String(pos)) >= 0 ? 'sel' : '';
    hdn.value = sel.join(',');
}

// Values (all columns, hidden ones too) of the picked rows of a selector.
function FnSelGetSelected(id) {
    var hdn = FnGetEl(id + '_Sel'), rows = FnGetEl(id + '_tbl'), sel, arr = [], i;
    if (!hdn || !rows) return arr;
    sel = FnSplitList(hdn.value);
    for (i = 0; i < sel.length; i++) arr.push(rows.tBodies[0].rows[parseInt(sel[i], 10)].getAttribute('data-values').split('|'));
    return arr;
}

function FnTreeSelect(id, link) {
    var div = FnGetEl(id), links, i;
    if (!div || div.getAttribute('data-enabled') === '0') return false;
    links = div.getElementsByTagName('a');
    for (i = 0; i < links.length; i++) links[i].className = '';
    link.className = 'sel';
    FnSetVal(id + '_Sel', link.getAttribute('data-value'));
    return false;
}

// ---------------------------------------------------------------------------
// Start-up: draw the toolbar and set up the grids once the page is there.
// ---------------------------------------------------------------------------

function FnFASInit() {
    var divs = document.getElementsByTagName('div'), i, hdn;
    for (i = 0; i < divs.length; i++) {
        if (divs[i].getAttribute('data-fasgrid') && !objFASGrids[divs[i].id]) FnGrdInit(divs[i].id);
    }
    if (FnGetEl('divToolBar')) {
        hdn = FnGetEl('HdnScrType');
        objTB.Build(hdn ? hdn.value : objTB.scrType);
        objTB.fnChangeTBBtn(objTB.scrType);
    }
}

if (document.readyState === 'loading') {
    document.addEventListener('DOMContentLoaded', FnFASInit);
} else {
    FnFASInit();
}
