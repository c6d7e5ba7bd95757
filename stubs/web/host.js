// Stand-in for the host: the host's client functions that the pages call.
function SysGet(id) { var e = document.getElementById(id); return e ? e.value : ''; }
function SysSetValue(id, value) { var e = document.getElementById(id) || document.getElementsByName(id)[0]; if (e) e.value = value; }
function SysSubmit() { document.forms[0].submit(); }
function SysButton(event, url) { location.href = url; }
function SysInputOnBlur(input) { input.className = input.className.replace(' focus', ''); }
function SysInputOnFocus(input) { input.className += ' focus'; }
function SysSort(list, column) {
    var sort = document.getElementById(list + '_Sort'), desc = document.getElementById(list + '_SortDesc');
    desc.value = (sort.value == column && desc.value != '1') ? '1' : '';
    sort.value = column;
    SysSubmit();
}
function SysShowTab(strip, page) {
    var pages = document.getElementById(strip).querySelectorAll('.tabpage');
    for (var i = 0; i < pages.length; i++) pages[i].style.display = pages[i].id == page ? '' : 'none';
}
// A modal popup: the page opened in an iframe over this one, with Modal=1. It may set window.parent.returnValue,
// then calls window.parent.SysCloseModalPopup(); onClose gets that value.
var sysModalClose = null;
function SysOpenModalPopup(url, onClose) {
    window.returnValue = undefined;
    sysModalClose = onClose;
    var frame = document.createElement('iframe');
    frame.id = 'SysModal';
    frame.src = url + (url.indexOf('?') < 0 ? '?' : '&') + 'Modal=1';
    document.body.appendChild(frame);
}
function SysCloseModalPopup() {
    var frame = document.getElementById('SysModal');
    if (frame) frame.parentNode.removeChild(frame);
    if (sysModalClose) { var close = sysModalClose; sysModalClose = null; close(window.returnValue); }
}
