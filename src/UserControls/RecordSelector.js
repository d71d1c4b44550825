// Client functions that the record selector's onclick attributes call. Pages that host the control include this file.

// Opens the selection window at the URL that the control built
function OpenModalDialog(url, name, height, width) {
    window.open(url, name, 'height=' + height + ',width=' + width + ',resizable=yes,scrollbars=yes');
}

// Tells the user why the selection window does not open
function showmessage(message) {
    alert(message);
}

// Goes to the New page
function openlink(url) {
    window.location.href = url;
}

// Opens the control's link in a window of its own
function popupwindow(url, width, height) {
    window.open(url, '_blank', 'width=' + width + ',height=' + height + ',resizable=yes,scrollbars=yes');
}
