// Custom labels page (CustomLabel/CustomLabel.aspx): a tree link fills the editor and the fields the save and reset read.
function clSet(ids, on) { for (var i = 0; i < ids.length; i++) document.getElementById(ids[i]).disabled = !on; }
function clFill(status, table, field, caption, mask) {
    document.getElementById('hidoprstatus').value = status;
    document.getElementById('lblTableName').value = table;
    document.getElementById('lblFieldName').value = field;
    document.getElementById('txtcaption').value = caption;
    document.getElementById('txtMask').value = mask;
}
function fillCustomLabels(value, target, treeId) {
    var v = value.split('||'), t = target.split('||');
    clFill('0', t[0], t[1], v[0] || '', v[1] || '');
    if (v[2]) document.getElementById('cmbDataType').value = v[2];
    clSet(['txtcaption', 'txtMask', 'cmbMask', 'cmbDataType', 'cmdUpdate', 'cmdDelete'], true);
}
function clearControls(name, node) {
    var shared = name == 'State Label' || name == 'Zip Label' || name == 'Phone' || name == 'Fax';
    clFill(name == 'Custom Label' ? '2' : (shared ? '1' : '3'), name, name, '', '');
    clSet(['txtcaption', 'txtMask', 'cmbMask', 'cmbDataType', 'cmdUpdate'], shared);
    clSet(['cmdDelete'], true);
}
function chkIsGlobal(op) { return op != 'reset' || confirm('Reset the selected custom labels?'); }
function FillMask() { var m = document.getElementById('cmbMask').value; document.getElementById('txtMask').value = m == 'None(Default)' ? '' : m; }
// Mask box: keeps only the mask characters ( ) & ? 9 - : . ; a key in the predefined list copies its mask.
function MaskItems(e) {
    e = e || window.event;
    if ((e.target || e.srcElement).id == 'cmbMask') { FillMask(); return true; }
    var box = document.getElementById('txtMask'), kept = box.value.replace(/[^()&?9\-:.]/g, '');
    if (kept != box.value) box.value = kept;
    return true;
}
// Tree: the id of the node link clicked (its link fills the editor), so the click goes on.
function GetTreeVwNodeId(e) {
    e = e || window.event;
    var a = e.target || e.srcElement;
    while (a && a.tagName != 'A') a = a.parentNode;
    return a ? a.id : true;
}
