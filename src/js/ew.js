// Client script of the site: page objects, phrases, sorting and row highlighting

// Page object
function ew_Page(name) {
	this.Name = name;
	this.PageID = "";
	this.FormID = "";
	this.ValidateRequired = false;
	this.Form_CustomValidate = null;
}

// Client-side phrases
function ew_Language(phrases) {
	this.Phrases = phrases || {};
}
ew_Language.prototype.Phrase = function(id) {
	return this.Phrases[id] || id;
};

// Follow the sort URL of a column header
function ew_Sort(e, url, type) {
	window.location = url;
}

// Row highlighting, with the classes that the table names in its data attributes
function ew_RowTable(row) {
	var el = row;
	while (el && el.tagName != "TABLE")
		el = el.parentNode;
	return el;
}
function ew_ToggleClass(el, cls, on) {
	if (!cls) return;
	var classes = (el.className || "").split(" ").filter(function(c) { return c && c != cls; });
	if (on) classes.push(cls);
	el.className = classes.join(" ");
}
function ew_MouseOver(e, row) {
	ew_ToggleClass(row, ew_RowTable(row).getAttribute("data-rowhighlightclass"), true);
}
function ew_MouseOut(e, row) {
	ew_ToggleClass(row, ew_RowTable(row).getAttribute("data-rowhighlightclass"), false);
}
function ew_Click(e, row) {
	var cls = ew_RowTable(row).getAttribute("data-rowselectclass");
	ew_ToggleClass(row, cls, (" " + row.className + " ").indexOf(" " + cls + " ") < 0);
}

// Form checks: an error names the field and stops the submit
function ew_OnError(page, elm, msg) {
	alert(msg);
	if (elm.focus) elm.focus();
	return false;
}
function ew_HasValue(elm) {
	if (!elm.type && elm.length) { // checkbox or radio list
		for (var i = 0; i < elm.length; i++)
			if (elm[i].checked) return true;
		return false;
	}
	if (elm.type == "checkbox" || elm.type == "radio")
		return elm.checked;
	return elm.value.replace(/^\s+|\s+$/g, "") != "";
}
function ew_CheckInteger(value) {
	return value == "" || /^[+-]?\d+$/.test(value.replace(/^\s+|\s+$/g, ""));
}
