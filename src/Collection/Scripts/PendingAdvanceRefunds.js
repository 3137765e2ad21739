// The page's own script: date pickers on From and To, the page's messages and the close button.

// Puts a date picker on From and To; the server calls it again after each partial postback, which replaces them.
function dateload() {
    $('#txtFrom, #txtTo').datepicker({ dateFormat: 'dd/mm/yy' });
}

// Shows a message of the given type (Info, Warning, Error) in divErrorMessage, once the page is there.
function ShowError(type, text) {
    $(function () {
        $('#divErrorMessage').attr('class', type).text(text);
    });
}

$(document).on('click', '#btnDialogClose', function () {
    window.close();
});
