/* Client script of the Discharge Entry page (IP/DischargeEntry.aspx): the dialogs and pickers the
   server's scripts call, and the visible buttons wired to the hidden ones that post back. Events are
   bound on the document, so they keep working after the UpdatePanel's partial postbacks. */

var DateTimeFormat = 'd/m/Y h:i:s A';   /* dd/MM/yyyy hh:mm:ss tt, as the server parses it */

/* A message from the server: type is the title (Warning, Info). */
function ShowError(type, message) {
    $(function () {
        $('<div class="divShowError"></div>').text(message).dialog({
            title: type, modal: true, resizable: false, width: 420,
            buttons: { OK: function () { $(this).dialog('close'); } },
            close: function () { $(this).dialog('destroy').remove(); }
        });
    });
}

/* Date and time pickers on the discharge and death dates. */
function DrawPicker() {
    $('#txtDate, #txtDeathDate').not(':disabled').datetimepicker({ format: DateTimeFormat, step: 15 });
}

/* The markup's calendar link: a date picker on the element with that id, when the page has one. */
function NewCal(id, format) {
    var field = $('#' + id);
    if (field.length > 0) {
        field.datetimepicker({ format: 'd/m/Y', timepicker: false }).datetimepicker('show');
    }
}

/* Request details are shown: a pending request gets a button to cancel it. */
function GetPatientDetails() {
    var pending = $('#hfPendingStatus').val();
    if ((pending === 'Pending' || pending === 'SchPending') && $('#hfCancelStatus').val() !== 'Y') {
        $('<input type="button" id="btCancelRequest" class="NewButton nd" value="Cancel Request" style="margin: 10px;" />').prependTo('#ptVisit');
    }
}

/* The discharge is billed: its dates and status stay as saved. */
function ShowDiagnosis() {
    $('#txtDeathDate').prop('disabled', true);
    ShowError('Info', 'Discharge bill is done for this patient: the discharge cannot be changed.');
}

function ShowBedStatusDialog() {
    ShowError('Info', 'Cleaning of the bed of this patient is completed. Please check the bed status before the patient goes back to it.');
}

function ShowPendingDialog() {
    $('#divPendingAlert').dialog({
        title: 'Pending Request', modal: true, resizable: false, width: 420,
        buttons: { OK: function () { $(this).dialog('close'); } }
    });
}

/* After a discharge saved from a requisition: the screen starts afresh. */
function redirectToPage() {
    window.location.href = 'DischargeEntry.aspx';
}

/* A dialog over part of the form, kept inside the UpdatePanel so its fields are posted back. */
function ShowFormDialog(content, title, onOk) {
    $(content).dialog({
        title: title, modal: true, resizable: false, width: 360, appendTo: '#UPDpanel',
        buttons: { OK: onOk, Cancel: function () { $(this).dialog('close'); } }
    });
}

/* After every load and partial postback. Mono renders a disabled list without its disabled attribute. */
function pageLoad() {
    $('select.aspNetDisabled').prop('disabled', true);
}

$(document).on('keydown', '#txtPatientNo', function (e) {
    if (e.which === 13) {
        e.preventDefault();
        __doPostBack('btPatientSearch', '');
    }
});

$(document).on('click', '#btSearch', function (e) {
    e.preventDefault();
    $('#txtPatientSearch').val('');
    ShowFormDialog('#PatientSearch', 'Search Discharge', function () {
        if ($.trim($('#txtPatientSearch').val()) === '') {
            ShowError('Warning', 'Please enter Patient ID');
            return;
        }
        __doPostBack('btneditPatient', '');
    });
});

$(document).on('keydown', '#txtPatientSearch', function (e) {
    if (e.which === 13) {
        e.preventDefault();
        $(this).closest('.ui-dialog').find('.ui-dialog-buttonpane button:first').click();
    }
});

$(document).on('click', '#btSave', function (e) {
    e.preventDefault();
    __doPostBack('btnadvsav', '');
});

$(document).on('click', '#btDelete', function (e) {
    e.preventDefault();
    $('#txtPatientReason').val('');
    ShowFormDialog($('#txtPatientReason').closest('div'), 'Reason for Delete', function () {
        var reason = $.trim($('#txtPatientReason').val());
        if (reason === '') {
            ShowError('Warning', 'Please enter the reason');
            return;
        }
        $('#hdnreason').val(reason);
        __doPostBack('btDeletePatient', '');
    });
});

$(document).on('click', '#btCancelRequest', function () {
    if (confirm('Cancel this request?')) {
        __doPostBack('btCancel', '');
    }
});

$(document).on('change', '#DdlStatus', function () {
    if ($(this).val() === 'E') {
        __doPostBack('DdlStatus', '');
    } else {
        $('#lblDeath, #txtDeathDate').css('visibility', 'hidden');
    }
});

$(document).on('click', '#btnClose', function (e) {
    e.preventDefault();
    if (window.parent !== window && window.parent.$) {
        window.parent.$('#CallingPageDiv').dialog('close');
    } else {
        window.close();
    }
});
