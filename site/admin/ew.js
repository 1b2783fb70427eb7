// Browser script of the admin pages: the functions that the pages' markup calls, nothing more.

// Phrases used in the browser (the server-side phrases live in lang/english.xml)
var ewLanguage = {
	phrases: {
		EnterRequiredField: "Please enter required field",
		ExportToEmail: "Email",
		EmailExportNotAvailable: "Export to e-mail is not available."
	},
	Phrase: function(id) {
		var s = this.phrases[id];
		return (typeof s == "string") ? s : id;
	}
};

// Page object: the page's script sets PageID, FormID, ValidateRequired and ValidateForm
function ew_Page(name) {
	this.Name = name;
	this.PageID = "";
	this.FormID = "";
	this.ValidateRequired = false; // the browser checks run only when the page turns them on
}
ew_Page.prototype.ValidateForm = function(fobj) { return true; };
ew_Page.prototype.Form_CustomValidate = function(fobj) { return true; };

// Form by id or name
function ew_GetForm(id) {
	return document.getElementById(id) || document.forms[id] || null;
}

// Column header: go to the sort URL (left button only)
function ew_Sort(e, url, type) {
	if (e && e.button && e.button != 0) return;
	if (url) window.location.href = url;
}

// Row highlight and selection, with the classes named by the table's data-row*class attributes
function ew_RowTable(row) {
	var t = row ? row.parentNode : null;
	while (t && t.nodeName != "TABLE") t = t.parentNode;
	return t;
}
function ew_RowClass(row, attr) {
	var t = ew_RowTable(row);
	return t ? (t.getAttribute(attr) || "") : "";
}
function ew_HasClass(el, c) {
	return (" " + el.className + " ").indexOf(" " + c + " ") > -1;
}
function ew_AddClass(el, c) {
	if (c && !ew_HasClass(el, c)) el.className = (el.className ? el.className + " " : "") + c;
}
function ew_RemoveClass(el, c) {
	if (c) el.className = (" " + el.className + " ").replace(" " + c + " ", " ").replace(/^\s+|\s+$/g, "");
}
function ew_MouseOver(e, row) {
	ew_AddClass(row, ew_RowClass(row, "data-rowhighlightclass"));
}
function ew_MouseOut(e, row) {
	ew_RemoveClass(row, ew_RowClass(row, "data-rowhighlightclass"));
}
function ew_Click(e, row) {
	var c = ew_RowClass(row, "data-rowselectclass");
	if (!c) return;
	if (ew_HasClass(row, c))
		ew_RemoveClass(row, c);
	else
		ew_AddClass(row, c);
}

// Has the field a value? Text boxes, selects, single checkboxes/radios and groups of them
function ew_HasValue(obj) {
	if (!obj) return false;
	if (!obj.tagName && typeof obj.length == "number") { // a group of same-named inputs
		for (var i = 0; i < obj.length; i++)
			if (ew_HasValue(obj[i])) return true;
		return false;
	}
	var type = (obj.type || "").toLowerCase();
	if (type == "checkbox" || type == "radio")
		return obj.checked;
	if (obj.tagName == "SELECT") {
		for (var j = 0; j < obj.options.length; j++)
			if (obj.options[j].selected && obj.options[j].value != "") return true;
		return false;
	}
	return String(obj.value || "").replace(/^\s+|\s+$/g, "") != "";
}

// Show the message, focus the field and stop the submit
function ew_OnError(page, elm, msg) {
	alert(msg);
	var f = (elm && !elm.tagName && elm.length) ? elm[0] : elm;
	try {
		if (f && f.focus) f.focus();
		if (f && f.select && f.type == "text") f.select();
	} catch (ex) {}
	return false;
}

// E-mail address check (an empty value passes; the required check is separate)
function ew_CheckEmail(value) {
	value = String(value || "").replace(/^\s+|\s+$/g, "");
	if (value == "") return true;
	return /^[\w.%+'-]+@[\w-]+(\.[\w-]+)*\.[A-Za-z]{2,}$/.test(value); // as the server's ew_CheckEmail
}

// E-mail export is not part of this site
function ew_EmailDialogShow(opts) {
	alert(ewLanguage.Phrase("EmailExportNotAvailable"));
	return false;
}
