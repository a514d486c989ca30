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

// Opens the requisition screen in a dialog on the tray: the requisition in hdnView, else a new one.
function OpenRequisition() {
    var view = $("[name$='hdnView']");
    var url = 'StoreRequisitionEntry.aspx?Type=' + $('#hidReqType').val() + (view.val() ? '&SrcSlno=' + view.val() : '');
    view.val('');
    $('.ui-dialog-content').dialog('close');
    $('<div><iframe style="width: 100%; height: 100%; border: 0;"></iframe></div>')
        .dialog({ title: 'Store Requisition', modal: true, width: 600, height: 360, close: function () { $(this).dialog('destroy').remove(); } })
        .find('iframe').attr('src', url);
}
$(document).on('click', "[name$='btSave']", OpenRequisition);

// Opens the clicked row's requisition.
function getSrcSlno(row) {
    $("[name$='hdnView']").val($(row).find("[name$='hdnSrcSlno']").val());
    OpenRequisition();
}

// Called by the requisition screen after a save: closes it and lists the tray again.
function RefreshTray() {
    $('.ui-dialog-content').dialog('close');
    $("[name$='btnRefresh']").click();
}
