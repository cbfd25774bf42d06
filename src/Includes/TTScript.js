// Client script of the screens: toolbar, message box, navigation and task helpers.

var objTB = {
  // Action letters of the toolbar, with their captions.
  actions: [['F', 'Save draft'], ['V', 'View'], ['D', 'Delete'], ['N', 'Add'], ['M', 'Modify'], ['Z', 'Cancel'],
            ['C', 'Confirm'], ['A', 'Approve'], ['R', 'Reject'], ['L', 'Clear all'], ['P', 'Print'],
            ['H', 'History'], ['G', 'Get draft'], ['U', 'Get unauthorised'], ['E', 'Execute']],

  // Draws one button per action letter; a click posts the letter back.
  Build: function (mode) {
    var bar = document.getElementById('toolbar');
    if (!bar) return;
    bar.innerHTML = '';
    objTB.actions.forEach(function (a) {
      var b = document.createElement('input');
      b.type = 'button';
      b.id = 'TB_' + a[0];
      b.value = a[1];
      b.onclick = function () { objTB.Click(a[0]); };
      bar.appendChild(b);
    });
  },

  Click: function (letter) {
    var tool = document.getElementById('ToolTxt');
    document.getElementById('PrevToolTxt').value = tool.value;
    tool.value = letter;
    fnOnProcessStart();
    document.getElementById('GHU'.indexOf(letter) >= 0 ? 'btnGHUHidden' : 'btnToolHidden').click();
  },

  fnChangeTBBtn: function (mode) { objTB.Build(mode); }
};

function FnAfterTBaction(mode) { objTB.Build(mode); }

// Shows the MSGVALUE of an ERRMSG; the answer (Y, N, or empty for ok) goes back through btnHdnErrMsg.
function FnDispMsg(xml, a, b, btnType, title, modal, defEvent, defFocus, saveMsg) {
  var doc = new DOMParser().parseFromString(xml, 'text/xml');
  var node = doc.getElementsByTagName('MSGVALUE')[0];
  var text = node ? node.textContent : '';
  var answer = '';
  if (btnType == 'yesno') {
    answer = window.confirm(text + (saveMsg ? '\n' + saveMsg : '')) ? 'Y' : 'N';
  } else {
    window.alert(text);
  }
  document.getElementById('HdnErrMsgvalue').value = answer;
  document.getElementById('btnHdnErrMsg').click();
}

function FnLinkUp(url) { window.location.href = url; }

function FnSessionEnded() {
  window.alert('Your session has ended.');
  FnLinkUp('/UI_login.aspx');
}

function fnOnProcessStart() { document.body.style.cursor = 'wait'; }

function fnOnProcessEnd() { document.body.style.cursor = 'auto'; }

// Runs the client function of that name, if there is one.
function FnExecuteTasks(name) {
  if (typeof window[name] === 'function') window[name]();
}

// Applies the y/n flags of a task group to the element.
function FnTaskGroupsProp(id, enable, visible, readonly, rowhide, clear) {
  var el = document.getElementById(id);
  if (!el) return;
  if (enable) el.disabled = enable != 'y';
  if (visible) el.style.visibility = visible == 'y' ? 'visible' : 'hidden';
  if (readonly) el.readOnly = readonly == 'y';
  if (rowhide) {
    var row = el.closest('tr');
    if (row) row.style.display = rowhide == 'y' ? 'none' : '';
  }
  if (clear == 'y') el.value = '';
}

// A find button fills the names of the keys entered.
function FnFindKey() {
  document.getElementById('btnHidden').click();
}

// The toolbar is drawn at load when no startup script drew it.
document.addEventListener('DOMContentLoaded', function () {
  var bar = document.getElementById('toolbar');
  if (bar && !bar.hasChildNodes()) objTB.Build(document.getElementById('HdnScrType').value);
});
