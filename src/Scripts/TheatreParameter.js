// The Theatre Parameter page's own script: its messages, number-only boxes and pickers.

// Shows a message of the page in a dialog; the title is 'Info', 'Warning' or 'Error'.
function ShowError(title, message) {
    $('<div></div>').text(message).dialog({
        title: title,
        modal: true,
        buttons: { OK: function () { $(this).dialog('close'); } }
    });
}

// Lets digits and editing keys into a box; other keys are dropped.
function NumbersOnly(event) {
    var key = event.which;
    return key < 32 || (key >= 48 && key <= 57);
}

// Offers the medical stores ('store') or fee services ('fee') whose name holds what was typed;
// choosing one puts its code and name into the hidden fields that the server reads.
function Picker(box, kind, codeField, nameField) {
    $('#' + box).autocomplete({
        source: 'Lookup.ashx?kind=' + kind,
        select: function (event, ui) {
            $('#' + codeField).val(ui.item.code);
            $('#' + nameField).val(ui.item.label);
        }
    });
}

// ASP.NET AJAX calls pageLoad after the first load and after each partial postback, which
// replaces the boxes, so the pickers are set up again each time.
function pageLoad() {
    Picker('txtMSname', 'store', 'txtMSnameHideList', 'txtMSnameActiveList');
    Picker('txtSurgeonFee', 'fee', 'hidSurgeonFeeCode', 'hidSurgeonFeeDesc');
    Picker('txtAnesthesiologistFee', 'fee', 'hidAnesthesiologistFeeCode', 'hidAnesthesiologistFeeDesc');
    Picker('txtAnesthesiaCharges', 'fee', 'hidAnesthesiaChargesCode', 'hidAnesthesiaChargesDesc');
}
