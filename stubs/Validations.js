// Stand-in for the larger program's shared js/Validations.js: only what BulkWholeBloodBag.aspx calls.
function ShowError(title, message) {
    alert(title + ': ' + message);
}

// The larger program's tab shell sets up its tabs here; this page is not inside it, so there are none.
function loadTabs() {
}

// Stands for opening the larger program's edit screen, which is not here: says which record it would open.
function LoadEditTargetPage(masterId, bagNo) {
    ShowError('Edit', 'Would open separation record ' + masterId + ' of whole blood bag ' + bagNo);
}
