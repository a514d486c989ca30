// The store requisition tray's client script.

// Puts a dd/mm/yyyy date picker on the date boxes.
function DrawPicker() {
    $('.serchdateclass').datepicker({ dateFormat: 'dd/mm/yy' });
}

// Shows the message in the Alerts control's box.
function ShowError(title, message) {
    $('#divAlert').text(message).dialog({ title: title, modal: true });
}

// Fits the InnerHeight parts to the window.
function AdjustResolution() {
    $('.InnerHeight').each(function () {
        $(this).css({ 'max-height': $(window).height() - $(this).offset().top - 60, 'overflow-y': 'auto' });
    });
}

// Puts the priority (H, L or A) into hdnFilter and lists it through btnLoadSumm.
function LoadSummInfo(type, element) {
    $('#hdnFilter').val(type);
    $('#btnLoadSumm').click();
}
